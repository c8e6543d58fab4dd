' A modal form collects the settings for placing a surface heating or cooling field: wet or dry
' system, wall or ceiling type, bottom and top positions for wet wall fields, a dry panel type,
' and a hatch option. Init fills the combo boxes. Changing either selection runs TypeChanged,
' which decides which inputs are visible. Draw validates wet wall positions and sets DialogResult
' to Yes; the shared wetwall flag lets FormClosing cancel that close when validation failed.
' LastDrawn shows a summary of the element that was just placed.
Imports WeltaVex.Database
Imports WeltaVex.FormSupport

Public Class WallHeatingFieldsDrawing

    ''' <summary>
    ''' Set to 1 when a Draw click fails validation. FormClosing then cancels the close that the
    ''' click's DialogResult asks for, so the user can correct the input.
    ''' </summary>
    Dim wetwall As Integer = 0

    Sub New()
        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.

    End Sub

    ''' <summary>
    ''' Returns the value of the selected system item: 0 for wet and 1 for dry, as Init adds them.
    ''' TypeChanged and Button_Draw_Click branch on it.
    ''' </summary>
    Public Property WetDry() As Integer
        Get
            Return FormSupport.GetComboValueInt(ComboBox_System)
        End Get
        Set(ByVal Value As Integer)
            FormSupport.SetComboValue(ComboBox_System, Value)
        End Set
    End Property

    ''' <summary>
    ''' Returns the value of the selected type item: 0 for wall and 1 for ceiling, as Init adds
    ''' them.
    ''' </summary>
    Public Property Type() As Integer
        Get
            Return FormSupport.GetComboValueInt(ComboBox_Type)
        End Get
        Set(ByVal Value As Integer)
            FormSupport.SetComboValue(ComboBox_Type, Value)
        End Set
    End Property

    Public ReadOnly Property IsHatch() As Boolean
        Get
            Return cbHatch.Checked
        End Get
    End Property

    ''' <summary>
    ''' The text is converted to Integer implicitly, so text that is not a whole number makes the
    ''' getter throw. Read it only after Button_Draw_Click has accepted the input.
    ''' </summary>
    Public Property Pos_Bottom() As Integer
        Get
            Return TextBox_PosB.Text
        End Get
        Set(ByVal Value As Integer)
            TextBox_PosB.Text = Value
        End Set
    End Property

    Public Property Pos_Top() As Integer
        Get
            Return TextBox_PosT.Text
        End Get
        Set(ByVal Value As Integer)
            TextBox_PosT.Text = Value
        End Set
    End Property

    ''' <summary>
    ''' Returns the selected dry panel's typeid as a string. ComboBox_PanelType_SelectedIndexChanged
    ''' uses it as the lookup key in the drypanel table.
    ''' </summary>
    Public Property PanelType() As String
        Get
            Return GetComboValueStr(ComboBox_PanelType)
        End Get
        Set(ByVal value As String)
            FormSupport.SetComboValue(ComboBox_PanelType, value)
        End Set
    End Property

    ''' <summary>
    ''' Captions are assigned here at load time, so they override whatever text the designer holds.
    ''' </summary>
    Private Sub WallHeatingFieldsDrawing_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.Text = "Felület hűtés/fűtés mező rajzolása"
        Label_System.Text = "Rendszer:"
        Label_Type.Text = "Típus:"
        Button_Draw.Text = "Lehelyez"
        Button_End.Text = "Befejez"

        Label_Drawn.Text = "Lehelyezve:"
        Label_PositionB.Text = "Alsó pozíció:"
        Label_PositionT.Text = "Felső pozíció:"
        cbHatch.Text = "Sraffozás"
    End Sub

    Sub Init()
        ComboBox_System.Items.Clear()
        Dim i As ComboItem = New ComboItem(0, "Nedves")
        ComboBox_System.Items.Add(i)
        i = New ComboItem(1, "Száraz")
        ComboBox_System.Items.Add(i)
        ' Setting SelectedIndex raises SelectedIndexChanged, so TypeChanged already runs during
        ' Init.
        ComboBox_System.SelectedIndex = 0
        i = New ComboItem(0, "Fali")
        ComboBox_Type.Items.Add(i)
        i = New ComboItem(1, "Mennyezeti")
        ComboBox_Type.Items.Add(i)
        ComboBox_Type.SelectedIndex = 0
        Label_Drawn.Enabled = False

        ' This first fill lists every dry panel with no wall or ceiling filter. TypeChanged
        ' refills the list with the matching filter once the dry system is chosen.
        FormSupport.FillComboBox(ComboBox_PanelType, DatabaseManager.Instance("drypanel"), "typeid", Nothing, "name", True, "DryPanel", , , , True)
        ComboBox_PanelType.SelectedIndex = 0

        Label_LastDrawn.Text = ""

        Label_Dry.Text = ""
        Label_Dry2.Text = ""

        TextBox_PosB.Select()
    End Sub

    ''' <summary>
    ''' Wet fields show their area in the active drawing, divided by 1,000,000 and rounded to two
    ''' decimals; for example, 2,500,000 becomes 2.5 m². Dry fields show the panel type currently
    ''' selected in the form, not a value read from the element.
    ''' </summary>
    Sub LastDrawn(ByVal wh_element As DryWetField)
        Label_Drawn.Enabled = True
        If TypeOf wh_element Is WetWallField Then
            Label_LastDrawn.Text = "Terület:" + Math.Round(CType(wh_element, WetWallField).Area(Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument) / 1000000, 2).ToString + " m²"
        ElseIf TypeOf wh_element Is WetCeilingField Then
            Label_LastDrawn.Text = "Terület:" + Math.Round(CType(wh_element, WetCeilingField).Area(Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument) / 1000000, 2).ToString + " m²"
        ElseIf TypeOf wh_element Is DryCeilingField Then
            Label_LastDrawn.Text = PanelType
        ElseIf TypeOf wh_element Is DryWallField Then
            Label_LastDrawn.Text = PanelType
        Else
            Label_LastDrawn.Text = ""
        End If
    End Sub

    Private Sub ComboBox_System_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBox_System.SelectedIndexChanged
        TypeChanged()
    End Sub

    Private Sub ComboBox_Type_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBox_Type.SelectedIndexChanged
        TypeChanged()
    End Sub

    ''' <summary>
    ''' There are three cases. Wet wall (0, 0) shows the position boxes and the height label. Dry,
    ''' for either type, shows the panel list filtered by iswall or isceiling. Wet ceiling shows
    ''' only the hatch checkbox.
    ''' </summary>
    Private Sub TypeChanged()
        Button_Draw.Enabled = True
        cbHatch.Visible = False
        If (WetDry = 0) AndAlso (Type = 0) Then
            Label_PositionB.Visible = True
            Label_PositionT.Visible = True
            Label_PositionB.Text = "Alsó pozíció:"
            ComboBox_PanelType.Visible = False

            Label_Dry.Text = "Magasság: "
            Label_Dry2.Text = ""

            TextBox_PosB.Visible = True
            TextBox_PosT.Visible = True
            Label_mm.Visible = True
            Label_mm_2.Visible = True
        ElseIf WetDry = 1 Then
            Label_PositionB.Visible = True
            Label_PositionB.Text = "Panel típusa:"
            Label_PositionT.Visible = False

            If Type = 0 Then
                FillComboBox(ComboBox_PanelType, DatabaseManager.Instance("drypanel"), "typeid", Nothing, "name", True, "DryPanel", "iswall", New Object() {True}, , True)
            Else
                FillComboBox(ComboBox_PanelType, DatabaseManager.Instance("drypanel"), "typeid", Nothing, "name", True, "DryPanel", "isceiling", New Object() {True}, , True)
            End If
            If ComboBox_PanelType.Items.Count > 0 Then
                ComboBox_PanelType.SelectedIndex = 0
            Else
                ' An empty filtered list leaves no panel to place, so Draw stays disabled until
                ' another selection re-enables it at the top of this method.
                Button_Draw.Enabled = False
            End If
            ComboBox_PanelType.Visible = True
            ' This direct call refreshes the panel details. Setting SelectedIndex to an index that
            ' is already selected does not raise the event, so the labels would otherwise keep
            ' stale text.
            ComboBox_PanelType_SelectedIndexChanged(Nothing, Nothing)

            TextBox_PosT.Visible = False
            TextBox_PosB.Visible = False
            Label_mm.Visible = False
            Label_mm_2.Visible = False
        Else
            cbHatch.Visible = True
            Label_PositionB.Visible = False
            Label_PositionT.Visible = False
            ComboBox_PanelType.Visible = False

            Label_Dry.Text = ""
            Label_Dry2.Text = ""

            TextBox_PosT.Visible = False
            TextBox_PosB.Visible = False
            Label_mm.Visible = False
            Label_mm_2.Visible = False
        End If
    End Sub

    Private Sub TextBox_Height_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles TextBox_PosT.Validating
    End Sub

    ''' <summary>
    ''' Only wet wall input is validated; every other combination goes straight to Yes. The checks
    ''' run in order: top must be a positive integer, bottom may also be zero, and bottom must be
    ''' below top. For example, bottom 200 with top 200 fails the last check.
    ''' </summary>
    Private Sub Button_Draw_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button_Draw.Click
        wetwall = 0
        If (WetDry = 0) AndAlso (Type = 0) Then
            ErrorProvider.Clear()
            If Not FormSupport.CheckTextBoxInteger(ErrorProvider, TextBox_PosT, "Az értéknek pozitív egész számnak kell lennie", True) Then
                TextBox_PosT.Select()
                wetwall = 1
            ElseIf Not FormSupport.CheckTextBoxInteger(ErrorProvider, TextBox_PosB, "Az értéknek pozitív egésznek vagy nullának kell lennie", False) Then
                TextBox_PosB.Select()
                wetwall = 1
            ElseIf CInt(TextBox_PosB.Text) >= CInt(TextBox_PosT.Text) Then
                ErrorProvider.SetError(TextBox_PosB, "Az alsó pozíciónak kisebbnek kell lennie a felső pozíciónál!")
                TextBox_PosB.Select()
                wetwall = 1
            End If
        End If
        ' DialogResult is set even when validation failed. Setting it starts the close, and
        ' FormClosing cancels it when wetwall is 1.
        DialogResult = Windows.Forms.DialogResult.Yes
    End Sub

    Private Sub WallHeatingFieldsDrawing_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing
        If wetwall = 1 Then
            ' The flag is reset so that a later close, such as from the end button or the window's
            ' close box, is not blocked as well.
            wetwall = 0
            e.Cancel = True
        End If
    End Sub

    Private Sub ComboBox_PanelType_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBox_PanelType.SelectedIndexChanged
        Try
            Dim panelcode As String = PanelType

            ' The panel is looked up by typeid through a filtered index. Any lookup or conversion
            ' error lands in the Catch and blanks both detail labels.
            Dim dt As Table = DatabaseManager.Instance("drypanel")
            Dim ind As Table.Index = dt.GetIndex("typeid", "typeid")
            ind.SetFilter(panelcode)
            If ind.FilterDataSet.RecordCount > 0 Then
                Label_Dry.Text = "Átmérő: " & ind.FilterDataSet.Fields.FieldByName("diameter").Value & " mm; Csőhossz:" & ind.FilterDataSet.Fields.FieldByName("length").Value & " mm"
                ' The calculation area is length × 75 / 1,000,000, rounded to three decimals; for
                ' example, a length of 10,000 mm gives 0.75 m².
                Label_Dry2.Text = "Terület: " & ind.FilterDataSet.Fields.FieldByName("area").Value & " m²; Számítási terület: " & Math.Round(CDbl(ind.FilterDataSet.Fields.FieldByName("length").Value) * 75 / 1000000, 3).ToString() & " m²"
            Else
                ' An unknown panel code is thrown on purpose so the Catch clears the labels the
                ' same way it does for a failed lookup.
                Throw New Exception()
            End If
        Catch testEx As Exception
            Label_Dry.Text = ""
            Label_Dry2.Text = ""
        End Try
    End Sub

    Private Sub TextBox_PosB_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox_PosB.TextChanged
        Try
            ' Height is top minus bottom; for example, top 2000 and bottom 300 show 1700 mm. Empty
            ' or non-numeric text in either box falls to the Catch, which leaves only the caption.
            Label_Dry.Text = "Magasság: " + CStr(CInt(TextBox_PosT.Text) - CInt(TextBox_PosB.Text)) + " mm"
        Catch
            Label_Dry.Text = "Magasság: "
        End Try

    End Sub

    Private Sub TextBox_PosT_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox_PosT.TextChanged
        Try
            ' This repeats the bottom handler so the height label follows edits to either box.
            Label_Dry.Text = "Magasság: " + CStr(CInt(TextBox_PosT.Text) - CInt(TextBox_PosB.Text)) + " mm"
        Catch
            Label_Dry.Text = "Magasság: "
        End Try
    End Sub

End Class
