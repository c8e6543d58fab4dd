' Drives the radiator editor, where the user picks a connection type, two valves, a height and
' length filter and a radiator type, and sees how much of the room's heat demand is covered.
' Initialize restores the last validated choices from the shared m_Save fields, fills the
' connection-type list and registers both valve connections with the host form. Valve button
' clicks and CreateConnecteds register the connections again whenever a valve changes.
' ValidatingControls stores the choices back into the shared fields. InitializeObject writes them
' onto the radiator object, and BeforeCommit attaches that radiator to the room. Option Compare
' Text makes string comparisons here case-insensitive.
Option Compare Text

Imports WeltaVex.Database
Imports WeltaVex.Drawing

Partial Public Class RadiatorUserControl
	Inherits EquipmentUserControl


	''' <summary>
	''' Room the radiator belongs to. It must be set before Initialize runs, because Initialize
	''' reads its HeatingPower, and the power calculation and BeforeCommit also use it.
	''' </summary>
	Private m_Room As Objects.Room = Nothing
	''' <summary>
	''' Put in front of each valve type id when it is passed to SetConnected, but not when it is
	''' stored on the object.
	''' </summary>
	Private Const VALVE_PREFIX As String = "__RADIATOR_VALVE_"

	Public m_Valve1 As String
	Public m_Valve2 As String

	Public m_Valve1Diameter As String
	Public m_Valve2Diameter As String

	Public m_Valve1Connectivity As Integer
	Public m_Valve2Connectivity As Integer

	Public m_Valve1Edge As Boolean
	Public m_Valve2Edge As Boolean

	''' <summary>
	''' Shared fields hold the last validated selection for every instance, so the next editor opens
	''' with the same connection type and valves.
	''' </summary>
	Public Shared m_SaveConnectType As Integer
	Public Shared m_SaveValve1 As String
	Public Shared m_SaveValve2 As String
	Public Shared m_SaveValveText1 As String
	Public Shared m_SaveValveText2 As String
	Public Shared m_SaveValve1Diameter As String
	Public Shared m_SaveValve2Diameter As String
	Public Shared m_SaveValve1Connectivity As Integer
	Public Shared m_SaveValve2Connectivity As Integer
	Public Shared m_SaveValve1Edge As Boolean
	Public Shared m_SaveValve2Edge As Boolean


	Public Sub New()
		InitializeComponent()
	End Sub

	Public Property Room() As Objects.Room
		Get
			Return m_Room
		End Get
		Set(ByVal Value As Objects.Room)
			m_Room = Value
		End Set
	End Property

	Public Overrides ReadOnly Property EQFittingType() As EQFittingType
		Get
			Return WeltaVex.EQFittingType.Radiator
		End Get
	End Property

	''' <summary>
	''' Gives the Id of the selected ComboItem, or -1 when nothing is selected or the item is some
	''' other type.
	''' </summary>
	Public ReadOnly Property ConnectType() As Integer
		Get
			Dim item As ComboItem
			If Not ConnectTypeComboBox.SelectedItem Is Nothing Then
				If (ConnectTypeComboBox.SelectedItem.GetType Is GetType(ComboItem)) Then
					item = CType(ConnectTypeComboBox.SelectedItem, ComboItem)
					Return CInt(item.Id)
				End If
			End If
			Return -1
		End Get
	End Property

	Public ReadOnly Property Valve1() As String
		Get
			Return m_Valve1
		End Get
	End Property

	Public ReadOnly Property Valve2() As String
		Get
			Return m_Valve2
		End Get
	End Property

	''' <summary>
	''' Accepts a record unless a chosen height or length differs from the record's field of the
	''' same name.
	''' </summary>
	Private Class TypeIdFilterer
		Implements FormSupport.RecordFilterer

		Private m_uc As RadiatorUserControl

		Public Sub New(ByVal uc As RadiatorUserControl)
			m_uc = uc
		End Sub

		Public Function Filter(ByVal ds As WeltaVex.Database.DataSetBase) As Boolean Implements FormSupport.RecordFilterer.Filter
			Dim comboBoxes As New Dictionary(Of String, ComboBox)

			comboBoxes.Add("height", m_uc.HeightComboBox)
			comboBoxes.Add("length", m_uc.LengthComboBox)

			For Each fieldname As String In New String() {"height", "length"}
				Dim value As Object = FormSupport.GetComboValue(comboBoxes(fieldname))

				' Only a Double value other than -1 restricts the record. A missing value, another
				' type or -1 lets every record through for that field.
				If Not value Is Nothing AndAlso value.GetType Is GetType(System.Double) AndAlso CDbl(value) <> -1 Then
					Dim dataField As Database.Field = ds.Fields.FieldByName(fieldname)

					' A field that is missing or has no value does not reject the record.
					If Not dataField Is Nothing AndAlso Not dataField.Value Is Nothing AndAlso Not dataField.Value.Equals(CDbl(value)) Then
						Return False
					End If
				End If
			Next

			Return True
		End Function
	End Class

	''' <summary>
	''' Valve 1 goes to connection index 0 with system 2, and valve 2 goes to index 1 with system 3.
	''' InitializeObject and the button handlers use the same pairing. A Nothing valve is passed as
	''' Nothing, without the prefix.
	''' </summary>
	Public Sub CreateConnecteds()
		Dim value As String

		value = m_Valve1
		If Not value Is Nothing Then value = VALVE_PREFIX + value
		m_Form.SetConnected(GetType(Objects.Radiator), value, 0, m_Valve1Diameter, m_Valve1Connectivity, 2)

		value = m_Valve2
		If Not value Is Nothing Then value = VALVE_PREFIX + value
		m_Form.SetConnected(GetType(Objects.Radiator), value, 1, m_Valve2Diameter, m_Valve2Connectivity, 3)
	End Sub

	Public Overloads Overrides Sub Initialize(ByVal form As EQFittingBaseForm, ByVal t As Type)
		' Set before MyBase.Initialize so the filterer is already in place when the base
		' initialization runs.
		m_TypeIdFilterer = New TypeIdFilterer(Me)
		MyBase.Initialize(form, t)

		LoadConnectTypes()

		m_Valve1 = m_SaveValve1
		m_Valve2 = m_SaveValve2
		Valve1TextBox.Text = m_SaveValveText1
		Valve2TextBox.Text = m_SaveValveText2

		m_Valve1Diameter = m_SaveValve1Diameter
		m_Valve1Connectivity = m_SaveValve1Connectivity
		m_Valve1Edge = m_SaveValve1Edge

		m_Valve2Diameter = m_SaveValve2Diameter
		m_Valve2Connectivity = m_SaveValve2Connectivity
		m_Valve2Edge = m_SaveValve2Edge

		WaterTemperatureGroupBox.Text = "Vízhőmérséklet"
		SupplyLabel.Text = "Előremenő:"
		ReturnLabel.Text = "Visszatérő:"

		SupplyTextBox.Text = ProjectMan.ProjectManager.Instance.Project.GetProperty("HC_Forw")
		ReturnTextBox.Text = ProjectMan.ProjectManager.Instance.Project.GetProperty("HC_Bacw")
		HeatingPowerTextBox.Text = m_Room.HeatingPower.ToString

		' Runs last, once the valve fields hold their restored values.
		CreateConnecteds()
	End Sub

	Protected Overrides Sub InitializeObject(ByVal obj As Objects.NonPipe)
		MyBase.InitializeObject(obj)

		obj.SetValue("MainTypeId", obj.TypeId)	'radiator has no virtual types
		' The type id is built from the base id, the connection type and both valves. For example
		' "R1", type 3 and valves "A" and "B" give "R1_T3_E_A_B".
		obj.SetValue("TypeId", obj.TypeId + "_T" + CInt(ConnectType).ToString + "_E_" + m_Valve1 + "_" + m_Valve2)

		obj.SetValue("ConnectType", ConnectType)

		obj.SetValue("Valve1", Valve1)
		obj.SetValue("Valve1Text", Valve1TextBox.Text)
		' The valve's diameter and connectivity go on the object's connections 0 and 1, along with
		' the same system numbers that SetConnected uses.
		obj(0).SetValue("Diameter", m_Valve1Diameter)
		obj(0).SetValue("ConnectionType", m_Valve1Connectivity)
		obj(0).SetValue("System", 2)

		obj.SetValue("Valve2", Valve2)
		obj.SetValue("Valve2Text", Valve2TextBox.Text)
		obj(1).SetValue("Diameter", m_Valve2Diameter)
		obj(1).SetValue("ConnectionType", m_Valve2Connectivity)
		obj(1).SetValue("System", 3)

		obj.SetValue("Edge1", m_Valve1Edge)
		obj.SetValue("Edge2", m_Valve2Edge)
		obj.SetValue("HeatingPower", RadiatorPowerTextBox.Text)
		' Runs after the valve and edge values are set, so the connections are rebuilt from them.
		CType(obj, Objects.Radiator).UpdateConnections()

		obj.SetValue("Parent", Room.Handle.Value)
	End Sub

	Private Sub LoadConnectTypes()
		Dim connectTable As Database.Table

		ConnectTypeComboBox.Items.Clear()
		connectTable = DatabaseManager.Instance.Item("connecttype")
		If connectTable Is Nothing Then Exit Sub

		connectTable.First()
		While Not connectTable.Eof
			ConnectTypeComboBox.Items.Add(New ComboItem(connectTable.Fields.FieldByName("id").Value, connectTable.Fields.FieldByNameLang("name").Value.ToString))
			connectTable.Next()
		End While
		' Sorting reorders the items after they are added, so SetConnectType finds the saved type
		' by Id and not by position.
		ConnectTypeComboBox.Sorted = True
		SetConnectType(m_SaveConnectType)
	End Sub

	''' <summary>
	''' Selects the item whose Id equals value. If none matches, it selects the first item, or
	''' clears the selection when the list is empty.
	''' </summary>
	Private Sub SetConnectType(ByVal value As Integer)
		Dim i As Integer

		For i = 0 To ConnectTypeComboBox.Items.Count - 1
			If ConnectTypeComboBox.Items(i) IsNot Nothing And CType(ConnectTypeComboBox.Items(i), ComboItem).Id.Equals(value) Then
				ConnectTypeComboBox.SelectedIndex = i
				Exit Sub
			End If
		Next
		If ConnectTypeComboBox.Items.Count > 0 Then
			ConnectTypeComboBox.SelectedIndex = 0
		Else
			ConnectTypeComboBox.SelectedIndex = -1
		End If
	End Sub

	Public Overrides Sub InitializeControls()
		MyBase.InitializeControls()

		ConnectTypeLabel.Text = "Kapcs. típusa:"
		Valve1Button.Text = "Választ"
		Valve1Label.Text = "Előremenő szelep:"
		Valve2Button.Text = "Választ"
		Valve2Label.Text = "Visszatérő szelep:"
		HeightLabel.Text = "Magasság:"
		LengthLabel.Text = "Hosszúság:"

		RoomGroupBox.Text = "Helyiség"
		HeatingPowerLabel.Text = "Hőszükséglet:"
		HeatedPowerLabel.Text = "Kifűtött összteljesítmény:"
		RadiatorPowerLabel.Text = "Radiátor teljesítmény:"
		HeatedPowerLabel.ForeColor = System.Drawing.Color.Black
	End Sub

	Private Sub Valve1Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Valve1Button.Click
		Dim valveForm As RadiatorValveForm = New RadiatorValveForm

		valveForm.Initialize(0)
		' On OK the valve fields are replaced and the connection is registered again at once. On
		' cancel nothing changes.
		If Windows.Forms.DialogResult.OK = VersionShift.ShowModal(valveForm, True) Then
			Valve1TextBox.Text = valveForm.ValveName
			m_Valve1 = valveForm.TypeId
			m_Valve1Diameter = valveForm.Diameter
			m_Valve1Connectivity = valveForm.Connectivity
			m_Valve1Edge = valveForm.Edge
			m_Form.SetConnected(GetType(Objects.Radiator), VALVE_PREFIX + m_Valve1, 0, m_Valve1Diameter, m_Valve1Connectivity, 2)
		End If
	End Sub

	Private Sub Valve2Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Valve2Button.Click
		Dim valveForm As RadiatorValveForm = New RadiatorValveForm

		valveForm.Initialize(1)
		If Windows.Forms.DialogResult.OK = VersionShift.ShowModal(valveForm, True) Then
			Valve2TextBox.Text = valveForm.ValveName
			m_Valve2 = valveForm.TypeId
			m_Valve2Diameter = valveForm.Diameter
			m_Valve2Connectivity = valveForm.Connectivity
			m_Valve2Edge = valveForm.Edge
			m_Form.SetConnected(GetType(Objects.Radiator), VALVE_PREFIX + m_Valve2, 1, m_Valve2Diameter, m_Valve2Connectivity, 3)
		End If
	End Sub

	''' <summary>
	''' Checks the controls only after the base checks pass, and stops at the first missing value.
	''' Because of Option Compare Text and VB string rules, a valve that is Nothing also equals "".
	''' </summary>
	Public Overrides Function ValidatingControls() As Boolean
		Dim success As Boolean = MyBase.ValidatingControls
		If success Then
			ErrorProvider.Clear()
			If ConnectTypeComboBox.SelectedIndex = -1 Then
				ConnectTypeComboBox.Select()
				ErrorProvider.SetError(ConnectTypeComboBox, "Kérem, adja meg az értéket!")
				Return False
			End If
			If m_Valve1 = "" Then
				Valve1TextBox.Select()
				ErrorProvider.SetError(Valve1Button, "Kérem adja meg a szelepet!")
				Return False
			End If
			If m_Valve2 = "" Then
				Valve2TextBox.Select()
				ErrorProvider.SetError(Valve2Button, "Kérem adja meg a szelepet!")
				Return False
			End If

			' The shared fields are updated only when validation succeeds, so cancelled or invalid
			' edits are not carried to the next editor.
			m_SaveConnectType = ConnectType
			m_SaveValve1 = m_Valve1
			m_SaveValve2 = m_Valve2
			m_SaveValveText1 = Valve1TextBox.Text
			m_SaveValveText2 = Valve2TextBox.Text

			m_SaveValve1Diameter = m_Valve1Diameter
			m_SaveValve2Diameter = m_Valve2Diameter

			m_SaveValve1Connectivity = m_Valve1Connectivity
			m_SaveValve2Connectivity = m_Valve2Connectivity

			m_SaveValve1Edge = m_Valve1Edge
			m_SaveValve2Edge = m_Valve2Edge
		End If
		Return success
	End Function

	Public Overrides Sub BeforeCommit(ByVal obj As Objects.NonPipe)
		MyBase.BeforeCommit(obj)

		' Registers the radiator as the room's heater, then marks the room modified in the current
		' drawing document.
		Room.SetHeater(CType(obj, Objects.Radiator))
		Room.Modified(Global.WeltaVex.Drawing.DrawingManager.Instance.Document)
	End Sub

	Private Sub TypeIdComboBox_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TypeIdComboBox.SelectedIndexChanged
		' An unknown type or a failed lookup gives 0, so the shown radiator power becomes 0.
		Dim power As Double = GetRadiatorPower(FormSupport.GetComboValue(TypeIdComboBox))
		Dim thw As Double = ProjectMan.ProjectManager.Instance.Project.GetProperty("HC_Forw")
		Dim thb As Double = ProjectMan.ProjectManager.Instance.Project.GetProperty("HC_Bacw")

		' Scales the catalogue power by the ratio of the log-mean temperature difference at the
		' project supply and return temperatures to the one at 90/70, raised to 1.26. For example,
		' with 70/50 and a 20 degree room the ratio is about 39.15/59.44 = 0.659, which gives
		' 0.591, so 1000 becomes 590. At 90/70 the power is unchanged.
		power *= (((thw - thb) / Math.Log((thw - m_Room.Temperature) / (thb - m_Room.Temperature))) / (20 / Math.Log((90 - m_Room.Temperature) / (70 - m_Room.Temperature)))) ^ 1.26
		power = Math.Floor(power)
		RadiatorPowerTextBox.Text = power.ToString
		HeatedPowerTextBox.Text = (power + m_Room.HeatedPower).ToString

		' The label is black when this radiator plus the room's existing heated power exceeds the
		' heating demand, and red otherwise.
		If power + m_Room.HeatedPower > m_Room.HeatingPower Then
			HeatedPowerLabel.ForeColor = System.Drawing.Color.Black
		Else
			HeatedPowerLabel.ForeColor = System.Drawing.Color.Red
		End If
	End Sub

	''' <summary>
	''' Looks up the "power" field of the radiator record whose typeid matches. It returns 0 when no
	''' record matches or any exception occurs.
	''' </summary>
	Private Function GetRadiatorPower(ByVal id As String) As Double
		Try
			Dim radiatorTable As Database.Table = DatabaseManager.Instance.Item("radiator")
			Dim typeIdIndex As Database.Table.Index = radiatorTable.GetIndex("typeid", "typeid")

			typeIdIndex.SetFilter(id)
			If (typeIdIndex.FilterDataSet.RecordCount > 0) Then
				Return CDbl(typeIdIndex.FilterDataSet.Fields.FieldByName("power").Value)
			End If
			Return 0
		Catch ex As Exception
			Return 0
		End Try
	End Function

	Protected Overrides Sub FamilyChanged()
		MyBase.FamilyChanged()

		' Reloads the height and length lists for the new family. Their change handlers then call
		' LoadTypeIds again.
		FormSupport.LoadHeightsToComboBox(HeightComboBox, LengthComboBox, FamilyComboBox, GetType(Objects.Radiator))
	End Sub

	Private Sub HeightComboBox_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles HeightComboBox.SelectedIndexChanged
		LoadTypeIds()
	End Sub

	Private Sub LengthComboBox_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles LengthComboBox.SelectedIndexChanged
		LoadTypeIds()
	End Sub
End Class
