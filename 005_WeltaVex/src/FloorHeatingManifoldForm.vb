' Shows a floor heating manifold's mixing unit and box choices, its type code and a per-circuit
' table of resistance and valve position. Initialize must be called with the manifold before the
' form is useful: it fills both combo boxes through FormSupport.FillComboBox, passing the
' manifold's Family, and then builds the list view. The save button reads the type code text box
' and the list view rows into a QueryTable and hands it to QueryListForm.JustSave. What gets saved
' is therefore the text Initialize put on screen, not the manifold object itself.
Imports WeltaVex.Objects


Public Class FloorHeatingManifoldForm

    ''' <summary>
    ''' Read only at the end of Initialize, so it must be set before Initialize is called to take
    ''' effect.
    ''' </summary>
    Public onlyshow As Boolean = False

    ''' <summary> A ComboBox-ban beállított keverő értéke. </summary>
    Public Property Mixing() As Integer
        Get
            Return FormSupport.GetComboValueInt(Me.MixingComboBox)
        End Get
        Set(ByVal value As Integer)
            FormSupport.SetComboValue(Me.MixingComboBox, value)
        End Set
    End Property

    ''' <summary> A ComboBox-ban beállított box értéke. </summary>
    Public Property Box() As Integer
        Get
            Return FormSupport.GetComboValueInt(Me.BoxComboBox)
        End Get
        Set(ByVal value As Integer)
            FormSupport.SetComboValue(Me.BoxComboBox, value)
        End Set
    End Property

    Private Sub FloorHeatingManifoldForm_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.Text = "Padlófűtés osztógyűjtő"
        MixingLabel.Text = "Keverőegység:"
        BoxLabel.Text = "Doboz:"
        TypeLabel.Text = "Típuskód:"
        ResistanceLabel.Text = "Ellenállás:"
        FileButton.Text = "Mentés"
    End Sub

    Public Sub Initialize(ByVal fhm As FloorHeatingManifold)

        FormSupport.FillComboBox(Me.MixingComboBox, Database.DatabaseManager.FLOORHEATINGMIXING, _
                                 "id", Nothing, "typeid", False, "", "family", New Object() {fhm.Family})
        ' A blank item with value -1 is appended after the database items, so the list always ends
        ' with an empty choice.
        Dim newparam As New ComboItem(-1, "")
        MixingComboBox.Items.Add(newparam)
        ' Assigned only after the list is filled, so the stored value can be matched against the
        ' items now present.
        Me.Mixing = fhm.FHMixing

        FormSupport.FillComboBox(Me.BoxComboBox, Database.DatabaseManager.MANIFOLDBOX, _
                                 "id", Nothing, "typeid", False, "", "family", New Object() {fhm.Family})
        Dim newparam2 As New ComboItem(-1, "")
        BoxComboBox.Items.Add(newparam2)
        Me.Box = fhm.FHMBox

        Me.TypeIDTextBox.Text = fhm.TypeName

        Me.ListView1.Columns.Add("Kör", 80)
        Me.ListView1.Columns.Add("Ellenállás", 80)
        Me.ListView1.Columns.Add("Szelep pozíció", 110)

        ' With no valves the table gets no rows and keeps the fixed widths set above.
        If fhm.ValveCount > 0 Then

            For i As Integer = 0 To fhm.ValveCount - 1

                Dim valve As ValvePosition = fhm(i)
                ' Circuits are numbered from 1, so index 0 shows as "1. Kör".
                Dim row As New ListViewItem(i + 1 & ". Kör")
                ' Resistance is rounded to three decimals; 12.34567 is shown as "12.346 Pa".
                row.SubItems.Add(Math.Round(valve.Resistance, 3) & " Pa")
                row.SubItems.Add(valve.ValvePos.ToString)
                Me.ListView1.Items.Add(row)

            Next

            ' Sizes each column to fit its header text, replacing the fixed widths given when the
            ' columns were added.
            Me.ListView1.AutoResizeColumns(ColumnHeaderAutoResizeStyle.HeaderSize)

        End If

        ' Only the two combo boxes are locked; the save button stays usable in show-only mode.
        If Me.onlyshow Then
            Me.MixingComboBox.Enabled = False
            Me.BoxComboBox.Enabled = False
        End If


    End Sub

    Private Sub FloorHeatingManifoldForm_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing
    End Sub

   
    Private Sub FileButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles FileButton.Click

        Dim tq As New QueryTable
        Dim columnwidths As New List(Of Integer)
        columnwidths.Add(140)
        columnwidths.Add(70)
        columnwidths.Add(120)
        columnwidths.Add(130)
        columnwidths.Add(120)
        tq.Titles = New List(Of TitleElement)
        Dim temptitle As TitleElement
        ' Five untitled title elements fix the column widths 140, 70, 120, 130 and 120; the rows
        ' added below fill at most three columns.
        For i As Integer = 0 To 4
            temptitle = New TitleElement("", columnwidths.Item(i))
            tq.Titles.Add(temptitle)
        Next

        tq.BlankRow()

        tq.AddBoldRow(New String() _
            {"Típuskód:", Me.TypeIDTextBox.Text})

        tq.BlankRow()
        tq.AddBoldRow(New String() {"Ellenállás:"})
        tq.AddBoldRow(New String() {"Kör", "Ellenállás", "Szelep pozíció"})
        ' Cells are copied as displayed text, so the saved resistances are the rounded values with
        ' the " Pa" suffix.
        For Each item As ListViewItem In Me.ListView1.Items
            tq.AddBoldRow(New String() {item.SubItems(0).Text, item.SubItems(1).Text, item.SubItems(2).Text})
        Next

        Dim qlf As New QueryListForm
        ' The form's caption is passed as both string arguments.
        qlf.JustSave(tq, Me.Text, Me.Text)


    End Sub
End Class
