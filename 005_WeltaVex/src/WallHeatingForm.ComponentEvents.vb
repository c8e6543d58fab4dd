' Wires the wall-heating form's controls to its recalculation routines, and manages a chain of
' clickable register labels that grows as registers are filled. Pipe-spacing and register changes
' recompute a pipe length and rerun the area calculation. Heating, cooling and material inputs
' rerun ValueChanged. Both paths are gated by form-level flags. The register labels share
' dryregistercounter, which marks the active label, and LabelControlList, which is keyed by
' register number, so labels must be activated strictly in order.
Option Compare Text

Partial Public Class WallHeatingForm
    Inherits System.Windows.Forms.Form

#Region " Component Events "
    Private Sub ComboBox_Register3_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBox_Register3.SelectedIndexChanged
        ' This runs only while areacalcneed is True, so code can set controls without
        ' recalculating each time. The area is divided by the circuit count and by 10^6: an area
        ' of 12,000,000 over 4 circuits gives 3. The resulting length goes to LengthCalcs for
        ' register 3, and then areacalc runs.
        If areacalcneed Then
            Dim l As Double = Objects.FloorHeating.CalculatePipeLength(Me.area / Circuits / 10 ^ 6, CInt(GetComboValue(ComboBox_PipeDist3)))
            LengthCalcs(l, CInt(GetComboValue(ComboBox_Register3)), 3)
            areacalc()
        End If
    End Sub

    Private Sub ComboBox_PipeDist3_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBox_PipeDist3.SelectedIndexChanged
        ' This repeats the register handler's recalculation, because the pipe length depends on
        ' both the spacing and the register selection.
        If areacalcneed Then
            Dim l As Double = Objects.FloorHeating.CalculatePipeLength(Me.area / Circuits / 10 ^ 6, CInt(GetComboValue(ComboBox_PipeDist3)))
            LengthCalcs(l, CInt(GetComboValue(ComboBox_Register3)), 3)
            areacalc()
        End If
    End Sub

    Private Sub CheckBox_Heating_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBox_Heating.CheckedChanged
        ' Each heating, cooling or material input below recalculates only while hpvaluecalcneed is
        ' True, so clearing the flag lets several fields change with no intermediate
        ' recalculation.
        If hpvaluecalcneed Then
            ValueChanged()
        End If
    End Sub
    Private Sub CheckBox_Cooling_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBox_Cooling.CheckedChanged
        If hpvaluecalcneed Then
            ValueChanged()
        End If
    End Sub
    Private Sub TextBox_Lambda_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox_Lambda.TextChanged
        If hpvaluecalcneed Then
            ValueChanged()
        End If
    End Sub
    Private Sub TextBox_Heating_Supply_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox_Heating_Supply.TextChanged
        If hpvaluecalcneed Then
            ValueChanged()
        End If
    End Sub
    Private Sub TextBox_Cooling_Supply_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox_Cooling_Supply.TextChanged
        If hpvaluecalcneed Then
            ValueChanged()
        End If
    End Sub
    Private Sub TextBox_Heating_Return_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox_Heating_Return.TextChanged
        If hpvaluecalcneed Then
            ValueChanged()
        End If
    End Sub
    Private Sub TextBox_Cooling_Return_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox_Cooling_Return.TextChanged
        If hpvaluecalcneed Then
            ValueChanged()
        End If
    End Sub
    Private Sub TextBox_Thickness_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox_Thickness.TextChanged
        If hpvaluecalcneed Then
            ValueChanged()
        End If
    End Sub
#End Region

#Region "Helper Functions"
    ''' <summary>
    ''' Looks up the selected cladding id in the wallmaterial table and returns its value field as a
    ''' Double. It returns 0 when no row matches, when the localized name is Nothing, or when any
    ''' step throws. A real zero and a failed lookup therefore look the same to callers.
    ''' </summary>
    Private Function GetWallMaterialValue() As Double
        Try
            Dim cid As Integer = GetComboValueInt(Me.ComboBox_Cladding)

            Dim t As Database.Table = Database.DatabaseManager.Instance("wallmaterial")
            Dim idxname As Database.Table.Index = t.GetIndex("id", "id")
            idxname.SetFilter(cid)
            If idxname.FilterDataSet.RecordCount > 0 Then
                If Not idxname.FilterDataSet.Fields.FieldByNameLang("name").Value Is Nothing Then
                    Return CDbl(idxname.FilterDataSet.Fields.FieldByName("value").Value)
                End If
            End If

        Catch ex As Exception
            Return 0
        End Try
        Return 0
    End Function

    ''' <summary>
    ''' Returns LabelName from the drypanel row filtered by tid, or "?" when no row matches or the
    ''' lookup throws.
    ''' </summary>
    Private Function GetDryFieldSizeNumber(ByVal tid As String) As String
        Try

            Dim t As Database.Table = Database.DatabaseManager.Instance("drypanel")
            Dim idxtid As Database.Table.Index = t.GetIndex("typeid", "typeid")
            idxtid.SetFilter(tid)
            If idxtid.FilterDataSet.RecordCount > 0 Then
                Return CStr(idxtid.FilterDataSet.Fields.FieldByName("LabelName").Value)
            End If
            Return "?"
        Catch ex As Exception
            Return "?"
        End Try
    End Function

    Private Sub Button_Add_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button_Add.Click
    End Sub
#End Region

    Private Sub Label_DryRegister2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Label_DryRegister2.Click
        ' Register 2 can only become active straight after register 1.
        If dryregistercounter <> 1 Then Exit Sub
        dryregistercounter = 2
        DryRegisterLabel_Format()
    End Sub

    Private Sub Label_DryRegister3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Label_DryRegister3.Click
        If dryregistercounter <> 2 Then Exit Sub
        ' Register 3 stays locked while label 2 shows only its bare prefix, meaning nothing has
        ' been entered for register 2. Option Compare Text makes this comparison case-insensitive.
        If Label_DryRegister2.Text = "2. regiszter: " Then
            Exit Sub
        End If
        dryregistercounter = 3
        ' Activating register 3 appends the next numbered label, placed 27 pixels lower for each
        ' existing label, so a further register becomes clickable.
        Dim label As New Label
        With label
            .AutoSize = True
            .Location = New Point(10, 50 + LabelControlList.Count * 27)
            .Name = "Label_DryRegister" & (LabelControlList.Count + 1).ToString
            .Text = (LabelControlList.Count + 1).ToString & ". regiszter: "
        End With
        AddHandler label.Click, AddressOf HandleDynamicDryregisterLabelClick
        Me.GroupBox4.Controls.Add(label)
        LabelControlList.Add(LabelControlList.Count + 1, label)

        DryRegisterLabel_Format()
    End Sub

    ''' <summary>
    ''' Handles the clicks on labels created at runtime. The clicked label's key is found by
    ''' scanning LabelControlList. The click is ignored unless that key directly follows the active
    ''' register and the previous label has text beyond its prefix.
    ''' </summary>
    Private Sub HandleDynamicDryregisterLabelClick(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim index As Integer
        For Each key As Integer In LabelControlList.Keys
            If CType(sender, Label).Equals(LabelControlList(key)) Then
                index = key
                Exit For
            End If
        Next
        If dryregistercounter <> (index - 1) Then Exit Sub
        If LabelControlList(index - 1).Text = ((index - 1).ToString & ". regiszter: ") Then
            Exit Sub
        End If
        dryregistercounter = index

        ' Keys below 12 add one more label, spaced by the gap between labels 1 and 2. Activating
        ' key 12 adds none.
        If index < 12 Then
            Dim distdif As Integer = Label_DryRegister2.Location.Y - Label_DryRegister1.Location.Y
            Dim startx As Integer = Label_DryRegister1.Location.X
            Dim starty As Integer = Label_DryRegister1.Location.Y

            Dim label As New Label
            With label
                .AutoSize = True
                .Location = New Point(startx, starty + LabelControlList.Count * distdif)
                .Name = "Label_DryRegister" & (LabelControlList.Count + 1).ToString
                .Text = (LabelControlList.Count + 1).ToString & ". regiszter: "
            End With
            AddHandler label.Click, AddressOf HandleDynamicDryregisterLabelClick
            Me.GroupBox4.Controls.Add(label)
            LabelControlList.Add(LabelControlList.Count + 1, label)

            ' The group box grows and the controls beneath it shift down by (index - 4) times the
            ' gap plus 3. With a 27-pixel gap and index 5, GroupBox4 becomes 210 high, GroupBox1
            ' and GroupBox2 move to 280, and the buttons move to 620.
            If index > 3 Then
                distdif = distdif + 3
                Me.GroupBox4.Size = New Size(Me.GroupBox4.Size.Width, 180 + (index - 4) * distdif)
                Me.GroupBox1.Location = New Point(Me.GroupBox1.Location.X, 250 + (index - 4) * distdif)
                Me.GroupBox2.Location = New Point(Me.GroupBox2.Location.X, 250 + (index - 4) * distdif)
                Me.btnCancel.Location = New Point(Me.btnCancel.Location.X, 590 + (index - 4) * distdif)
                Me.btnFinish.Location = New Point(Me.btnFinish.Location.X, 590 + (index - 4) * distdif)
            End If
        End If
        DryRegisterLabel_Format()
    End Sub

    ''' <summary>
    ''' Bolds the label whose key equals dryregistercounter and resets every other label to regular,
    ''' so the active register stands out.
    ''' </summary>
    Private Sub DryRegisterLabel_Format()
        Dim tkey As Integer
        For Each tkey In Me.LabelControlList.Keys
            If Me.dryregistercounter = tkey Then
                Me.LabelControlList(tkey).Font = New Font(Me.LabelControlList(tkey).Font, FontStyle.Bold)
            Else
                Me.LabelControlList(tkey).Font = New Font(Me.LabelControlList(tkey).Font, FontStyle.Regular)
            End If
        Next
    End Sub

    ''' <summary>
    ''' Holds the data for one circuit. PipeLength starts as Nothing and must be assigned before any
    ''' items are added to it.
    ''' </summary>
    Public Class Circuit
    Public PipeDist As Integer
    Public Register As Integer
    Public PipeLength As List(Of Integer)
    Public Power As Double
    Public CoolingPower As Double
    End Class
End Class
