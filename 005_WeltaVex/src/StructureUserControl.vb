' Lets the user assemble a layered wall structure from catalogue parts, compute its heat
' transmission coefficient U, compare it with the allowed U of the chosen structure type, and
' save, reload or delete structures in the user tables. Choosing a main group fills the group
' combo, which fills PartListView. Double-clicking a part appends a layer row to
' LaminatedListView. Each change to the layers, type or adjustment reruns UCalc, and its write to
' UTextBox triggers CompareU (colouring) and Modified (enabling Store). The enabled state of
' StoreButton doubles as the unsaved-changes flag, and the mode field decides whether Delete is
' available.
Option Compare Text

Imports System.ComponentModel
Imports WeltaVex.Database
Imports WeltaVex.FormSupport
Imports WeltaVex.Objects

''' <summary>
'''rétegelt szerkezetek megadása és kiértékelése U értékre
''' </summary>
''' <remarks></remarks>
Public Class StructureUserControl

    ''' <summary>
    ''' 0 means a new or unsaved structure and 1 means a loaded or stored one; the value is only
    ''' read inside SetMode, where it decides whether DeleteButton is enabled.
    ''' </summary>
    Dim mode As Integer

    ''' <summary>
    ''' Empty text reads as 0, which Check treats as "no U given". Setting the value fires
    ''' UTextBox.TextChanged, so it also recolours the box and enables Store.
    ''' </summary>
    Public Property U As Double
        Get
            If UTextBox.Text.Equals("") Then
                Return 0
            Else
                Return ToDouble(UTextBox.Text)
            End If

        End Get
        Set(ByVal value As Double)
            UTextBox.Text = value.ToString()


        End Set
    End Property
    ''' <summary>
    ''' Maps to the editable text of NameComboBox, not to the selected id; storing and deleting take
    ''' the id from GetComboValueInt instead.
    ''' </summary>
    Public Property LaminatedStructureName As String
        Get
            Return NameComboBox.Text
        End Get
        Set(ByVal value As String)
            NameComboBox.Text = value
        End Set
    End Property
    ''' <summary>
    ''' Getter rebuilds the list from the rows: column 0 is the order number, 1 the name, 2 the
    ''' thickness in mm and 4 the conductivity, with the ID taken from Tag, so every Tag must
    ''' convert with CInt. Column 3 is not read. The setter leaves column 3 empty and does not call
    ''' UCalc, so U keeps its previous text.
    ''' </summary>
    Public Property LaminatedStructure As List(Of LaminatedDetailStruct)
        Get
            Dim stack As New List(Of LaminatedDetailStruct)
            Dim lds As LaminatedDetailStruct
            For Each row As ListViewItem In LaminatedListView.Items
                lds = New LaminatedDetailStruct
                lds.ID = CInt(row.Tag)
                lds.num = CInt(row.SubItems(0).Text)
                lds.Thickness = ToDouble(row.SubItems(2).Text)
                lds.lambda = ToDouble(row.SubItems(4).Text)
                lds.name = row.SubItems(1).Text
                stack.Add(lds)
            Next
            Return stack
        End Get
        Set(ByVal value As List(Of LaminatedDetailStruct))
            LaminatedListView.Items.Clear()
            If Not value Is Nothing Then
                For Each lds As LaminatedDetailStruct In value
                    Dim line As New ListViewItem({lds.num, lds.name, lds.Thickness, "", lds.lambda})
                    line.Tag = lds.ID
                    LaminatedListView.Items.Add(line)

                Next
            End If

        End Set
    End Property

    ''' <summary>
    ''' -1 is the "no type" value that StoreButton_Click rejects. The setter calls CalcType so that
    ''' U and the allowed U shown match the new type.
    ''' </summary>
    Public Property Type As Integer
        Get
            Return GetComboValueInt(TypeComboBox)
        End Get
        Set(ByVal value As Integer)
            SetComboValue(TypeComboBox, value)
            CalcType()
        End Set
    End Property


    ''' <summary>
    ''' Percentage correction applied to U in UCalc. Empty text means 0, and the setter turns 0 back
    ''' into an empty box. Writing the text fires TextChanged, which recomputes U and enables Store.
    ''' </summary>
    Public Property AdjustmentFactor As Integer
        Get
            If AdjustmentTextBox.Text = "" Then
                Return 0
            Else
                Return CInt(AdjustmentTextBox.Text)
            End If

        End Get
        Set(ByVal value As Integer)
            AdjustmentTextBox.Text = CStr(value)
            If AdjustmentTextBox.Text = "0" Then
                AdjustmentTextBox.Text = ""
            End If


        End Set
    End Property

    ''' <summary>
    ''' Nothing is ignored, leaving the current description in place.
    ''' </summary>
    Public Property Description As String
        Get
            Return DescriptionTextBox.Text
        End Get
        Set(ByVal value As String)
            If value Is Nothing Then
                Return
            End If
            DescriptionTextBox.Text = value.ToString()

        End Set
    End Property

    ''' <summary>
    ''' Must run before use, because every combo starts empty. Selecting the first main group
    ''' cascades through the SelectedIndexChanged handlers to fill the group combo and then the part
    ''' list. SetMode(0) leaves the control in the new-structure state.
    ''' </summary>
    Public Sub Initialize()
        'Initialization of all the comboboxes

        FillComboBox(TypeComboBox, DatabaseManager.Instance.Item("laminatedstructuretype"), "id", Nothing, "name", True)

        FillComboBox(NameComboBox, DatabaseManager.Instance.UserTable("laminatedstructures"), "id", Nothing, "name", True)

        FillComboBox(LaminatedMainGroupComboBox, DatabaseManager.Instance.Item("laminatedmaingroup"), "id", Nothing, "name", True)
        If LaminatedMainGroupComboBox.Items.Count > 0 Then
            LaminatedMainGroupComboBox.SelectedIndex = 0
        End If
        SetMode(0)
    End Sub

    ''' <summary>
    ''' Only U is validated; an empty box and an explicit 0 both fail, because the U getter maps
    ''' empty text to 0.
    ''' </summary>
    Public Function Check() As Boolean
        If U = 0 Then
            [MsgBox]("Kérem, adja meg az U értékét!")
            Return False
        End If
        Return True
    End Function

    ''' <summary>
    ''' Sets the Hungarian captions. Column 3 of LaminatedListView and column 2 of PartListView,
    ''' which hold part ids, get no caption.
    ''' </summary>
    Private Sub StructureUserControl_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load


        OuterPartLabel.Text = "Külső rész"
        InnerPartLabel.Text = "Belső rész"

        StoreButton.Text = "Tárol"
        NewButton.Text = "Új"
        DeleteButton.Text = "Töröl"
        PartsLabel.Text = "Összetevők:"

        LaminatedListView.Columns(1).Text = "Megnevezés"
        LaminatedListView.Columns(2).Text = "Vastagság [mm]"
        LaminatedListView.Columns(4).Text = "Hővezetés [W/mK]"

        PartListView.Columns(0).Text = "Megnevezés"
        PartListView.Columns(1).Text = "Vastagság [mm]"
        PartListView.Columns(3).Text = "Hővezetés [W/mK]"

        AdjustmentLabel.Text = "U Korrekció %:"
        TypeLabel.Text = "Típus:"
        UpButton.Text = "Fel"
        DownButton.Text = "Le"
        PartDeleteButton.Text = "Töröl"

        DescriptionLabel.Text = "Leírás:"
        AffordableULabel.Text = "Megengedett U:"
        UValueLabel.Text = ""
        ThermalResUnitLabel.Text = "W/m²K"

    End Sub

    ''' <summary>
    ''' Computes U = 1 / (1/alphae + 1/alphai + sum of thickness/1000/conductivity), then scales it
    ''' by (1 + adjustment/100) and rounds to 4 decimals. For example, with alphae 25, alphai 8 and
    ''' one 300 mm layer of conductivity 0.5: 0.04 + 0.125 + 0.6 = 0.765, so U = 1.3072, and a 10%
    ''' adjustment gives 1.4379.
    ''' </summary>
    Private Sub UCalc()
        'U érték számolás
        Dim uval As Double = 0
        ' A boxed Integer is never Nothing, so the -1 "no type" value is the test that actually
        ' decides here.
        Dim type As Object = GetComboValueInt(TypeComboBox)
        Dim alphae, alphai As Double
        If type IsNot Nothing And CInt(type) <> -1 Then
            ' With no layers, U is cleared rather than shown from the surface terms alone.
            If LaminatedListView.Items.Count = 0 Then
                UTextBox.Clear()
                Return
            End If
            ' If no type row matches, both alphas stay 0; 1/0 gives Infinity in Double arithmetic,
            ' and 1/Infinity makes U 0.
            GetAlphas(CInt(type), alphae, alphai)
            uval += (1 / alphae + 1 / alphai)
            For Each row As ListViewItem In LaminatedListView.Items
                ' An empty or "0" conductivity is overwritten in the row itself with 0,01 (decimal
                ' comma) to avoid dividing by zero. The replaced text stays in the list and is
                ' what StoreButton_Click later saves.
                If row.SubItems(4).Text = "" = True Or row.SubItems(4).Text = "0" = True Then
                    row.SubItems(4).Text = "0,01"
                End If
                uval += (ToDouble(row.SubItems(2).Text) / 1000) / ToDouble(row.SubItems(4).Text)
            Next
            If uval <> 0 Then
                uval = 1 / uval

                ' Unparsable adjustment text is swallowed, leaving the unadjusted U.
                Try
                    If AdjustmentTextBox.Text <> "" Then
                        uval = uval * (1 + ToDouble(AdjustmentTextBox.Text) / 100)
                    End If
                Catch ex As Exception
                End Try


                ' This write fires UTextBox.TextChanged, which runs CompareU and Modified.
                UTextBox.Text = CStr(Math.Round(uval, 4))
                Return
            End If
        End If
        ' Reached when no type is selected or the total resistance is 0.
        UTextBox.Clear()
    End Sub

    ''' <summary>
    ''' Recomputes U first, then shows the allowed U ("affordableu") of the selected type, keeping
    ''' the last matching row. Any exception blanks the label. When no row matches, the label keeps
    ''' its previous value. CompareU runs last so it sees both new values.
    ''' </summary>
    Private Sub CalcType()
        UCalc()
        Try
            Dim laminatedtypetable = DatabaseManager.Instance.Item("laminatedstructuretype")
            Dim laminatedtypeindex = laminatedtypetable.GetIndex("id", New String() {"id"})
            laminatedtypeindex.SetFilter(New Object() {GetComboValueInt(TypeComboBox)})
            If laminatedtypeindex.FilterDataSet.RecordCount > 0 Then
                laminatedtypeindex.FilterDataSet.First()
                While Not laminatedtypeindex.FilterDataSet.Eof

                    UValueLabel.Text = CStr(CDbl(laminatedtypeindex.FilterDataSet.Fields.FieldByName("affordableu").Value))
                    laminatedtypeindex.FilterDataSet.Next()
                End While
            End If
        Catch ex As Exception
            UValueLabel.Text = ""
        End Try
        CompareU()

    End Sub

    ''' <summary>
    ''' A type change by the user also counts as an unsaved modification.
    ''' </summary>
    Private Sub TypeComboBox_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles TypeComboBox.SelectedIndexChanged
        CalcType()
        Modified()
    End Sub

    ''' <summary>
    ''' Resets U, the allowed U and the layer list, but not the name, description, adjustment or
    ''' type. Store is disabled after UTextBox.Clear, whose TextChanged event had just enabled it
    ''' through Modified.
    ''' </summary>
    Private Sub AllClear()
        UTextBox.Clear()
        UValueLabel.Text = ""
        LaminatedListView.Items.Clear()
        StoreButton.Enabled = False
        PartDeleteButton.Enabled = False
        DownButton.Enabled = False
        UpButton.Enabled = False

    End Sub

    ''' <summary>
    ''' Reads the outer and inner surface coefficients of type id; with several matching rows the
    ''' last one wins, and with none the ByRef arguments are left unchanged. A missing table throws.
    ''' </summary>
    Sub GetAlphas(ByVal id As Integer, ByRef alphae As Double, ByRef alphai As Double)
        Dim table = DatabaseManager.Instance.Item("laminatedstructuretype")
        If table IsNot Nothing Then
            ' Table found

            ' Try to get an index for sorting
            Dim i As Table.Index
            i = table.GetIndex("id", New String() {"id"})

            i.SetFilter(New Object() {id})


            If i.FilterDataSet.RecordCount > 0 Then
                i.FilterDataSet.First()
                While Not i.FilterDataSet.Eof
                    alphae = CDbl(i.FilterDataSet.Fields.FieldByName("alphae").Value)
                    alphai = CDbl(i.FilterDataSet.Fields.FieldByName("alphai").Value)

                    i.FilterDataSet.Next()
                End While
            End If
        Else
            ' Table not found
            Throw New Exception("PipeGraph tábla nem található")

        End If
    End Sub


    ''' <summary>
    ''' Always disables Store, so entering either mode discards the unsaved-changes flag. Delete is
    ''' enabled for any mode other than 0.
    ''' </summary>
    Private Sub SetMode(ByVal i As Integer)
        mode = i
        StoreButton.Enabled = False
        If mode = 0 Then
            DeleteButton.Enabled = False
        Else : DeleteButton.Enabled = True
        End If

    End Sub

    ''' <summary>
    ''' Enabling Store is the only record of unsaved changes; NewButton_Click checks it before
    ''' discarding them.
    ''' </summary>
    Private Sub Modified()
        StoreButton.Enabled = True
    End Sub

    ''' <summary>
    ''' Loads the saved structure whose id is selected: it reads the header row, then the detail
    ''' rows with the same id, resolving each part's display name. Filling the text boxes fires
    ''' TextChanged handlers that enable Store and rerun UCalc while the layer list is still empty.
    ''' SetMode(1) at the end disables Store again.
    ''' </summary>
    Private Sub NameComboBox_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles NameComboBox.SelectedIndexChanged
        AllClear()
        Dim table = DatabaseManager.Instance.UserTable("laminatedstructures")
        Dim table2 = DatabaseManager.Instance.UserTable("laminatedstructuresdetails")
        If table IsNot Nothing Then
            ' Get index for sorting and search
            Dim i As Table.Index
            i = table.GetIndex("id", New String() {"id"})

            i.SetFilter(New Object() {GetComboValueInt(NameComboBox)})

            If i.FilterDataSet.RecordCount > 0 Then
                i.FilterDataSet.First()
                While Not i.FilterDataSet.Eof

                    DescriptionTextBox.Text = CStr(i.FilterDataSet.Fields.FieldByName("description").Value)
                    AdjustmentTextBox.Text = CStr(i.FilterDataSet.Fields.FieldByName("adjustment").Value)
                    If AdjustmentTextBox.Text = "0" Then
                        AdjustmentTextBox.Clear()
                    End If

                    ' Setting the type and calling CalcType recomputes U from the still empty
                    ' layer list and refreshes the allowed U. The stored U is therefore assigned
                    ' after the type, so it wins.
                    SetComboValue(TypeComboBox, CInt(i.FilterDataSet.Fields.FieldByName("type").Value))
                    CalcType()
                    UTextBox.Text = CStr(i.FilterDataSet.Fields.FieldByName("u").Value)
                    CompareU()

                    i.FilterDataSet.Next()
                End While
            End If
        Else
            ' Table not found
            Throw New Exception("PipeGraph tábla nem található")

        End If

        ' Detail rows are added after the stored U has been written, and UCalc is not rerun, so
        ' the displayed U stays the stored value until the next change.
        If table2 IsNot Nothing Then
            ' Get index for sorting and search
            Dim i As Table.Index
            i = table2.GetIndex("id", New String() {"id"})

            i.SetFilter(New Object() {GetComboValueInt(NameComboBox)})

            If i.FilterDataSet.RecordCount > 0 Then
                i.FilterDataSet.First()
                While Not i.FilterDataSet.Eof
                    Dim nname As String = ""

                    ' The name comes from the first namelang row of type "Laminated" for the part
                    ' id; if none matches or the value is Nothing, the layer name stays empty.
                    Dim t = DatabaseManager.Instance.Item("namelang")
                    Dim index As Table.Index
                    index = t.GetIndex("type_typeid", New String() {"type", "typeid"})
                    index.SetFilter(New Object() {"Laminated", i.FilterDataSet.Fields.FieldByName("partid").Value.ToString()})

                    If index.FilterDataSet.RecordCount > 0 Then
                        index.FilterDataSet.First()
                        Dim f As Field = index.FilterDataSet.Fields.FieldByNameLang("HUN".ToLower)
                        If f IsNot Nothing AndAlso f.Value IsNot Nothing Then
                            nname = f.Value.ToString
                        End If
                    End If


                    ' Column 3 shows the part id, and Tag holds it as a string that CInt converts
                    ' again when the structure is read or stored.
                    Dim line As New ListViewItem({CStr(i.FilterDataSet.Fields.FieldByName("num").Value), nname, CStr(i.FilterDataSet.Fields.FieldByName("thickness").Value), CStr(i.FilterDataSet.Fields.FieldByName("partid").Value), CStr(i.FilterDataSet.Fields.FieldByName("thermalfact").Value)})
                    line.Tag = CStr(i.FilterDataSet.Fields.FieldByName("partid").Value)

                    LaminatedListView.Items.Add(line)


                    i.FilterDataSet.Next()
                End While
            End If
        Else
            ' Table not found
            Throw New Exception("PipeGraph tábla nem található")

        End If

        ' Called last, so that Store ends up disabled even though the field updates above
        ' re-enabled it.
        SetMode(1)

    End Sub

    ''' <summary>
    ''' Removes the header row with id rid and every detail row with that id.
    ''' </summary>
    Private Sub DeleteRecord(ByVal rid As Integer)
        Dim t2 As Table = DatabaseManager.Instance.UserTable("laminatedstructures")
        Dim t3 As Table = DatabaseManager.Instance.UserTable("laminatedstructuresdetails")

        'Record törlése

        Dim index2 As Table.Index = t2.GetIndex("id", New String() {"id"})
        index2.SetFilter(New Object() {rid})
        If index2.FilterDataSet.RecordCount > 0 Then
            index2.FilterDataSet.First()
            If index2.FilterDataSet.RecordCount > 0 Then
                index2.FilterDataSet.Delete()
            End If
        End If

        Dim index3 As Table.Index = t3.GetIndex("id", New String() {"id"})
        index3.SetFilter(New Object() {rid})
        If index3.FilterDataSet.RecordCount > 0 Then
            index3.FilterDataSet.First()
            ' The loop ends only once RecordCount drops to 0, so it relies on each Delete removing
            ' a row from the filtered set.
            While index3.FilterDataSet.RecordCount > 0
                index3.FilterDataSet.Delete()
            End While
        End If

    End Sub

    ''' <summary>
    ''' Stores by replacement: an existing id has its old rows deleted, then the header and detail
    ''' rows are inserted again under the same id. A new structure takes its id from the inserted
    ''' header record.
    ''' </summary>
    Private Sub StoreButton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles StoreButton.Click
        If Type = -1 Then
            [MsgBox]("Típust meg kell adnia!")
            Return
        End If

        ' -1 from the name combo is treated as a new structure with no rows to delete.
        Dim rid = GetComboValueInt(NameComboBox)
        If rid <> -1 Then
            DeleteRecord(rid)
        End If

        Dim t2 As Table = DatabaseManager.Instance.UserTable("laminatedstructures")
        Dim t3 As Table = DatabaseManager.Instance.UserTable("laminatedstructuresdetails")

        ' Cancel discards the pending insert before the exception is rethrown.
        t2.Insert()
        Try
            If rid = -1 Then
                rid = t2.Fields.RecordID
            End If
            t2.Fields.FieldByName("id").Value = rid

            Try
                ' Unparsable U text is saved as 0.
                t2.Fields.FieldByName("u").Value = ToDouble(UTextBox.Text)
            Catch ex As Exception
                t2.Fields.FieldByName("u").Value = 0.0
            End Try

            t2.Fields.FieldByName("name").Value = NameComboBox.Text
            Dim f As Integer = 0
            If AdjustmentTextBox.Text = "" Then
                f = 0
            Else
                ' CInt throws on non-integer text; AdjustmentTextBox_Validating restricts the box
                ' to whole numbers up to 100.
                f = CInt(AdjustmentTextBox.Text)
            End If
            t2.Fields.FieldByName("adjustment").Value = f
            t2.Fields.FieldByName("type").Value = GetComboValueInt(TypeComboBox)
            t2.Fields.FieldByName("description").Value = DescriptionTextBox.Text

            t2.Post()

        Catch
            t2.Cancel()
            Throw
        End Try

        ' Each layer is saved with the order number from column 0, the part id from Tag, the
        ' thickness in mm and the conductivity; the part id text in column 3 is not saved.
        For Each row As ListViewItem In LaminatedListView.Items
            t3.Insert()
            Try
                t3.Fields.FieldByName("id").Value = rid
                t3.Fields.FieldByName("partid").Value = CInt(row.Tag)
                t3.Fields.FieldByName("num").Value = CInt(row.SubItems(0).Text)
                t3.Fields.FieldByName("thickness").Value = ToDouble(row.SubItems(2).Text)
                t3.Fields.FieldByName("thermalfact").Value = ToDouble(row.SubItems(4).Text)
                t3.Post()

            Catch
                t3.Cancel()
                Throw
            End Try
        Next

        ' The combo is refilled so a new name appears in it, then the stored id is selected.
        FillComboBox(NameComboBox, DatabaseManager.Instance.UserTable("laminatedstructures"), "id", Nothing, "name", True)
        SetComboValue(NameComboBox, rid)

        SetMode(1)

        CalcType()

        ' Store is disabled last so that change events raised by the steps above don't leave it
        ' enabled.
        StoreButton.Enabled = False
    End Sub

    ''' <summary>
    ''' Typing in the name switches to mode 0, which disables Delete, and Store is enabled only when
    ''' the name is not empty.
    ''' </summary>
    Private Sub NameComboBox_TextUpdate(ByVal sender As Object, ByVal e As EventArgs) Handles NameComboBox.TextUpdate
        SetMode(0)
        If NameComboBox.Text = "" Then
            StoreButton.Enabled = False
        Else
            StoreButton.Enabled = True
        End If
    End Sub

    Private Sub LaminatedListView_MouseDoubleClick(ByVal sender As Object, ByVal e As MouseEventArgs) Handles LaminatedListView.MouseDoubleClick


    End Sub

    
    ''' <summary>
    ''' Up is allowed unless the selected row's number is "1", and Down unless it is the last item,
    ''' so Up depends on column 0 matching the row's position.
    ''' </summary>
    Private Sub LaminatedListView_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles LaminatedListView.SelectedIndexChanged
        If LaminatedListView.SelectedItems.Count > 0 Then
            PartDeleteButton.Enabled = True
            If LaminatedListView.SelectedItems(0).SubItems(0).Text <> "1" Then
                UpButton.Enabled = True
            Else
                UpButton.Enabled = False
            End If


            If LaminatedListView.SelectedItems(0) IsNot LaminatedListView.Items(LaminatedListView.Items.Count - 1) Then
                DownButton.Enabled = True
            Else
                DownButton.Enabled = False
            End If

        Else
            UpButton.Enabled = False
            DownButton.Enabled = False
            PartDeleteButton.Enabled = False
        End If

    End Sub

    ''' <summary>
    ''' Swaps the selected row with the one above by exchanging Tags and the texts of columns 1
    ''' onwards. Column 0 stays put, so the numbering remains 1..n. U is not recomputed, because the
    ''' summed layer resistances don't depend on order.
    ''' </summary>
    Private Sub UpButton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles UpButton.Click
        Dim i As Integer
        Dim selecteditem As ListViewItem = LaminatedListView.SelectedItems(0)

        i = selecteditem.Index

        Dim tag As Integer = CInt(LaminatedListView.Items(i).Tag)
        LaminatedListView.Items(i).Tag = LaminatedListView.Items(i - 1).Tag
        LaminatedListView.Items(i - 1).Tag = tag

        Dim str As String
        Dim j As Integer
        ' The bound comes from the first row; every row is built with five columns.
        For j = 1 To LaminatedListView.Items(0).SubItems.Count - 1
            str = LaminatedListView.Items(i).SubItems(j).Text
            LaminatedListView.Items(i).SubItems(j).Text = LaminatedListView.Items(i - 1).SubItems(j).Text
            LaminatedListView.Items(i - 1).SubItems(j).Text = str
        Next

        LaminatedListView.Items(i - 1).Selected = True
        LaminatedListView.Select()
        Modified()
    End Sub

    ''' <summary>
    ''' Mirror of UpButton_Click, swapping with the row below.
    ''' </summary>
    Private Sub DownButton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles DownButton.Click

        Dim i As Integer
        Dim selecteditem As ListViewItem = LaminatedListView.SelectedItems(0)

        i = selecteditem.Index

        Dim tag As Integer = CInt(LaminatedListView.Items(i).Tag)
        LaminatedListView.Items(i).Tag = LaminatedListView.Items(i + 1).Tag
        LaminatedListView.Items(i + 1).Tag = tag

        Dim str As String
        Dim j As Integer
        For j = 1 To LaminatedListView.Items(0).SubItems.Count - 1
            str = LaminatedListView.Items(i).SubItems(j).Text
            LaminatedListView.Items(i).SubItems(j).Text = LaminatedListView.Items(i + 1).SubItems(j).Text
            LaminatedListView.Items(i + 1).SubItems(j).Text = str
        Next

        LaminatedListView.Items(i + 1).Selected = True
        LaminatedListView.Select()
        Modified()
    End Sub

    ''' <summary>
    ''' Edits the thickness of the selected layer through NewThickness and writes the text back
    ''' unparsed. The UCalc that follows enables Store through UTextBox.TextChanged if the U text
    ''' changes.
    ''' </summary>
    Private Sub LaminatedListView_DoubleClick(ByVal sender As Object, ByVal e As EventArgs) Handles LaminatedListView.DoubleClick
        Dim t As New NewThickness

        t.TextBox1.Text = LaminatedListView.SelectedItems(0).SubItems(2).Text

        If DialogResult.OK <> VersionShift.ShowModal(t, True) Then
            Return
        End If

        LaminatedListView.SelectedItems(0).SubItems(2).Text = t.TextBox1.Text

        UCalc()
    End Sub

    ''' <summary>
    ''' Removes the selected layer and decrements the numbers of the rows after it; for example,
    ''' deleting row 2 of 4 renumbers rows 3 and 4 as 2 and 3.
    ''' </summary>
    Private Sub PartDeleteButton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles PartDeleteButton.Click
        'Ha az olvasottból eltérünk, modified!

        Dim i As Integer
        Dim del As Integer = LaminatedListView.SelectedItems(0).Index

        LaminatedListView.SelectedItems(0).Remove()

        For i = del To LaminatedListView.Items.Count - 1
            LaminatedListView.Items(i).SubItems(0).Text = CStr(CInt(LaminatedListView.Items(i).SubItems(0).Text) - 1)
        Next

        UCalc()
        Modified()
    End Sub

    Private Sub PartDeleteButton_Leave(ByVal sender As Object, ByVal e As EventArgs) Handles PartDeleteButton.Leave
        UpButton.Enabled = False
        DownButton.Enabled = False
    End Sub

    ''' <summary>
    ''' Appends the selected part as a new layer. The thickness comes from the part's column 1, or
    ''' from a prompt when that is empty or "0". The local named thickness holds the text that goes
    ''' into the conductivity column 4.
    ''' </summary>
    Private Sub PartListView_MouseDoubleClick(ByVal sender As Object, ByVal e As MouseEventArgs) Handles PartListView.MouseDoubleClick
        Dim line As ListViewItem
        Dim thickness As String
        Dim t2 As String
        Dim th As NewThickness
        If PartListView.SelectedItems(0).SubItems(1).Text = "" = True Or PartListView.SelectedItems(0).SubItems(1).Text = "0" = True Then
            th = New NewThickness
            If DialogResult.OK <> VersionShift.ShowModal(th, True) Then
                Return
            End If

            t2 = th.TextBox1.Text
        Else
            t2 = PartListView.SelectedItems(0).SubItems(1).Text
        End If

        'vastagság lekérdezés

        thickness = ""


        ' When the part has no conductivity of its own, GetThermalRes is looked up with the part
        ' id from column 2 and the chosen thickness.
        If PartListView.SelectedItems(0).SubItems(3).Text = "" = True Or PartListView.SelectedItems(0).SubItems(3).Text = "0" = True Then

            Dim i As Double = 0

            GetThermalRes(CInt(PartListView.SelectedItems(0).SubItems(2).Text), CDbl(t2), i)

            ' A lookup that gives no positive value falls back to asking the user via
            ' ThermalFactInput.
            If i <= 0 Then
                Dim te = New ThermalFactInput
                If DialogResult.OK <> VersionShift.ShowModal(te, True) Then
                    Return
                End If
                thickness = te.TextBox1.Text

            Else

                ' The looked-up value is multiplied by the thickness in metres; for example, 0.5
                ' at 200 mm gives 0.1.
                Dim j As Double = i * CDbl(t2) / 1000

                thickness = j.ToString()
            End If
        Else
            thickness = PartListView.SelectedItems(0).SubItems(3).Text
        End If

        ' The new row is numbered count + 1, column 3 carries the part id, and Tag is copied from
        ' the part row.
        line = New ListViewItem({CStr(LaminatedListView.Items.Count + 1), PartListView.SelectedItems(0).SubItems(0).Text, t2, PartListView.SelectedItems(0).SubItems(2).Text, thickness})
        line.Tag = PartListView.SelectedItems(0).Tag
        LaminatedListView.Items.Add(line)
        UCalc()
        Modified()
    End Sub

    ''' <summary>
    ''' Deletes the stored rows of the selected id without confirmation, then refills the name
    ''' combo. The layer list and the other fields are left as they are.
    ''' </summary>
    Private Sub DeleteButton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles DeleteButton.Click
        Dim rid = GetComboValueInt(NameComboBox)
        DeleteRecord(rid)

        NameComboBox.Text = ""

        FillComboBox(NameComboBox, DatabaseManager.Instance.UserTable("laminatedstructures"), "id", Nothing, "name", True)


        SetMode(0)
    End Sub


    ''' <summary>
    ''' Refills the groups for the chosen main group and selects the first one, which in turn
    ''' refills the part list.
    ''' </summary>
    Private Sub LaminatedMainGroupComboBox_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles LaminatedMainGroupComboBox.SelectedIndexChanged


        FillComboBox(LaminatedGroupComboBox, DatabaseManager.Instance.Item("laminatedgroup"), "id", Nothing, "name", False, "", "laminatedmaingroup", New Object() {GetComboValueInt(LaminatedMainGroupComboBox)}, "", True)

        If LaminatedGroupComboBox.Items.Count > 0 Then
            LaminatedGroupComboBox.SelectedIndex = 0
        End If

    End Sub


    ''' <summary>
    ''' Column order name, thickness, id, thermalfact is what PartListView_MouseDoubleClick reads as
    ''' columns 0 to 3.
    ''' </summary>
    Private Sub LaminatedGroupComboBox_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles LaminatedGroupComboBox.SelectedIndexChanged

        FillListView(PartListView, DatabaseManager.Instance.Item("laminated"), "id", {"name", "thickness", "id", "thermalfact"}, True, "Laminated", "laminatedgroup", CStr(GetComboValueInt(LaminatedGroupComboBox)))

    End Sub

    ''' <summary>
    ''' Turns U red when it exceeds the allowed value (for example 0.5 against an allowed 0.45) or
    ''' when it is empty while an allowed value is shown. Otherwise it is black, including when
    ''' there is no allowed value, the label holds "UValue", or parsing fails.
    ''' </summary>
    Private Sub CompareU()
        Try
            If UValueLabel.Text <> "" AndAlso UValueLabel.Text <> "UValue" Then
                Dim u0 As Double = ToDouble(UValueLabel.Text)

                If UTextBox.Text <> "" Then
                    Dim u1 As Double = ToDouble(UTextBox.Text)

                    If u1 > u0 Then
                        UTextBox.ForeColor = Color.Red
                        Return
                    End If

                Else
                    UTextBox.ForeColor = Color.Red
                    Return
                End If
            End If

        Catch ex As Exception
        End Try
        UTextBox.ForeColor = Color.Black
    End Sub

    ''' <summary>
    ''' Fires for UCalc's own writes as well, so every recomputation that changes the text marks the
    ''' structure modified.
    ''' </summary>
    Private Sub UTextBox_TextChanged(ByVal sender As Object, ByVal e As EventArgs) Handles UTextBox.TextChanged
        CompareU()
        Modified()
    End Sub


    ''' <summary>
    ''' U follows the adjustment at once; text that can't be parsed leaves U unadjusted.
    ''' </summary>
    Private Sub AdjustmentTextBox_TextChanged(ByVal sender As Object, ByVal e As EventArgs) Handles AdjustmentTextBox.TextChanged
        UCalc()
        Modified()
    End Sub

    Private Sub DescriptionTextBox_TextChanged(ByVal sender As Object, ByVal e As EventArgs) Handles DescriptionTextBox.TextChanged
        Modified()
    End Sub

    ''' <summary>
    ''' Finds a value for the part id at point thickness/100; an exact match on the composite index
    ''' wins, keeping the last matching row. Otherwise the nearest point among all rows of the part
    ''' is used. When the part has no rows, res is left as the caller passed it.
    ''' </summary>
    Public Sub GetThermalRes(ByVal id As Integer, ByVal thickness As Double, ByRef res As Double)
        'csak 1től 5ig közel, nem pontos
        Dim table = DatabaseManager.Instance.Item("laminatedthermalres")
        Dim i As Table.Index
        Dim dif As Double
        If table IsNot Nothing Then

            i = table.GetIndex("laminatedid_point", New String() {"laminatedid", "point"})
            i.SetFilter(New Object() {id, thickness / 100})
            If i.FilterDataSet.RecordCount > 0 Then
                i.FilterDataSet.First()
                While Not i.FilterDataSet.Eof
                    res = CDbl(i.FilterDataSet.Fields.FieldByName("thermalres").Value)

                    i.FilterDataSet.Next()
                End While
            Else
                i = table.GetIndex("laminatedid", New String() {"laminatedid"})
                i.SetFilter(New Object() {id})
                If i.FilterDataSet.RecordCount > 0 Then
                    i.FilterDataSet.First()

                    Dim disttemp As New Dictionary(Of Double, Double)
                    While Not i.FilterDataSet.Eof
                        res = CDbl(i.FilterDataSet.Fields.FieldByName("thermalres").Value)
                        ' Dictionary.Add throws if the part has two rows with the same point.
                        disttemp.Add(CDbl(i.FilterDataSet.Fields.FieldByName("point").Value), res)
                        i.FilterDataSet.Next()
                    End While

                    ' Large starting distance, so the first point always replaces it; strict
                    ' less-than means ties keep the key enumerated first. For example, a 250 mm
                    ' thickness (2.5) with points 2 and 3 picks 2.
                    dif = 100000
                    For Each d As Double In disttemp.Keys
                        If Math.Abs((thickness / 100) - d) < dif Then
                            dif = Math.Abs((thickness / 100) - d)
                            res = disttemp(d)
                        End If
                    Next

                End If
            End If

        Else
            ' Table not found
            Throw New Exception("PipeGraph tábla nem található")
        End If

    End Sub

    Private Sub PartListView_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles PartListView.SelectedIndexChanged

    End Sub

    ''' <summary>
    ''' An empty box is accepted and means no correction. Otherwise the text must pass
    ''' CheckTextBoxInteger and be at most 100; setting Cancel keeps focus in the box.
    ''' </summary>
    Private Sub AdjustmentTextBox_Validating(ByVal sender As Object, ByVal e As CancelEventArgs) Handles AdjustmentTextBox.Validating
        ErrorProvider1.Clear()
        If AdjustmentTextBox.Text = "" Then
            Return
        End If
        If Not CheckTextBoxInteger(ErrorProvider1, AdjustmentTextBox, "Az értéknek pozitív egész számnak kell lennie (1-100)", True) Then
            e.Cancel = True
        ElseIf Convert.ToInt32(AdjustmentTextBox.Text) > 100 Then
            ErrorProvider1.SetError(AdjustmentTextBox, "Az értéknek pozitív egész számnak kell lennie (1-100)")
            e.Cancel = True
        End If
    End Sub

    ''' <summary>
    ''' Uses the Store button's enabled state as the unsaved-changes flag and asks before
    ''' discarding. Description, adjustment and type are not reset by AllClear.
    ''' </summary>
    Private Sub NewButton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles NewButton.Click

        If StoreButton.Enabled = True Then
            If [MsgBox]("A struktúra definíció megváltozott, de még nincs elmentve. A változások el fognak veszni!", MsgBoxStyle.OkCancel) = MsgBoxResult.Cancel Then
                Return
            End If

        End If


        AllClear()
        NameComboBox.Text = ""
        NameComboBox.Focus()
    End Sub
End Class
