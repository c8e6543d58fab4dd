' Lets the user pick a family, a type id within that family and an insertion elevation, and then
' builds a NonPipe object of the selected type. Initialize fills the family list, selects either
' the fixed family or the last saved one, and restores the last saved type id. Changing the family
' reloads the type list through the family combo's SelectedIndexChanged handler. Shared fields
' keep the last accepted family, type id and per-type elevations for later instances, and
' ValidatingControls writes them only after both combos have a selection. Subclasses hook in
' through the overridable FamilyChanged, TypeIdChanged, InitializeObject, ObjectCreated and
' BeforeCommit methods.
Option Compare Text
Imports WeltaVex.FormSupport
Imports System.ComponentModel

Public Class EQFittingBaseUserControl
    ''' <summary>
    ''' Passed to LoadTypeIdsToComboBox when the type list is filled. It is Nothing unless a
    ''' subclass sets it before the type ids load.
    ''' </summary>
    Protected m_TypeIdFilterer As FormSupport.RecordFilterer = Nothing
    Private m_Type As Type
    ''' <summary>
    ''' -1 means the family is not fixed. Any other value makes Initialize select that family and
    ''' keeps the family combo disabled.
    ''' </summary>
    Private m_InitFamily As Integer = -1
	''' <summary>
	''' Shared by every instance and written only by ValidatingControls. Until then it holds the
	''' Integer default of 0, and SetFamily falls back to the first item if no family has that Id.
	''' </summary>
	Private Shared m_SaveFamily As Integer
	Private Shared m_SaveTypeId As String
    Protected m_Form As EQFittingBaseForm
    Public Sub New()
        InitializeComponent()
    End Sub
    ''' <summary>
    ''' Takes effect only if called before Initialize, which is where m_InitFamily is read.
    ''' </summary>
    Public Sub InitFamily(ByVal f As Integer)
        m_InitFamily = f
    End Sub

    Public Overridable ReadOnly Property EQFittingType As EQFittingType
        Get
            Return EQFittingType.Equipment
        End Get
    End Property
    ''' <summary>
    ''' Returns -1 when nothing is selected or the selected item is not a ComboItem.
    ''' </summary>
    Public ReadOnly Property Family() As Integer
        Get
            If Not FamilyComboBox.SelectedItem Is Nothing AndAlso FamilyComboBox.SelectedItem.GetType Is GetType(ComboItem) Then
                Dim item As ComboItem = CType(FamilyComboBox.SelectedItem, ComboItem)
                Return CInt(item.Id)
            Else
                Return -1
            End If
        End Get
    End Property

    ''' <summary>
    ''' Read from the TagStruct kept in the selected item's Tag. GetSaveElevation, SetSaveElevation
    ''' and CreateObject all depend on it being non-Nothing.
    ''' </summary>
    Public ReadOnly Property Type As Type
        Get
            If (Not (Me.TypeIdComboBox.SelectedItem) Is Nothing) AndAlso (Me.TypeIdComboBox.SelectedItem.GetType Is GetType(ComboItem)) Then
                Dim item As ComboItem = CType(Me.TypeIdComboBox.SelectedItem, ComboItem)
                Dim tag As FormSupport.TagStruct = CType(item.Tag, FormSupport.TagStruct)
                Return tag.Type
            Else
                Return Nothing
            End If
        End Get
    End Property
    ''' <summary>
    ''' Used as the inner key of m_SaveElevations, and returns 0 when no ComboItem is selected.
    ''' </summary>
    Public ReadOnly Property DefaultHeight As Double
        Get
            If (Not (Me.TypeIdComboBox.SelectedItem) Is Nothing) AndAlso (Me.TypeIdComboBox.SelectedItem.GetType Is GetType(ComboItem)) Then
                Dim item As ComboItem = CType(Me.TypeIdComboBox.SelectedItem, ComboItem)
                Dim tag As FormSupport.TagStruct = CType(item.Tag, FormSupport.TagStruct)
                Return tag.DefaultHeight
            Else
                Return 0
            End If
        End Get
    End Property
    Public ReadOnly Property TypeId() As String
        Get
            If Not TypeIdComboBox.SelectedItem Is Nothing AndAlso TypeIdComboBox.SelectedItem.GetType Is GetType(ComboItem) Then
                Dim item As ComboItem = CType(TypeIdComboBox.SelectedItem, ComboItem)
                Return CStr(item.Id)
            Else
                Return Nothing
            End If
        End Get
    End Property

    ''' <summary>
    ''' The outer key is the object type and the inner key is that type's default height. For
    ''' example, accepting 1.2 for a type whose default height is 0.9 makes any later selection of
    ''' that Type with default height 0.9 show 1.2.
    ''' </summary>
    Private Shared m_SaveElevations As New Dictionary(Of Type, Dictionary(Of Double, Double))
    Public ReadOnly Property Elevation As Double
        Get
            ' Empty text yields 0 without parsing, matching the Validating handler, which accepts
            ' an empty box.
            If Not ElevationTextBox.Text.Equals("") Then
                Return FormSupport.ToDouble(ElevationTextBox.Text)
            Else
                Return 0
            End If
        End Get
    End Property


    ''' <summary>
    ''' Order matters: LoadFamily fills the family list, and a changed selection reloads the type
    ''' ids. Only after the final family is set does SetTypeId search for the saved type id in that
    ''' family's list.
    ''' </summary>
    Public Overridable Sub Initialize(form As EQFittingBaseForm, ByVal t As System.Type)
        m_Type = t
		m_Form = form
        Me.LoadFamily()
        If m_InitFamily <> -1 Then
            FamilyComboBox.Enabled = False

            SetFamily(m_InitFamily)
        Else
            FamilyComboBox.Enabled = True

			SetFamily(m_SaveFamily)
        End If


		SetTypeId(m_SaveTypeId)
	End Sub

	Protected Overridable Sub FamilyChanged()
	End Sub

	Protected Overridable Sub TypeIdChanged()
	End Sub
	''' <summary>
	''' Looks for the item whose Id equals aFamily and otherwise falls back to the first item, or to
	''' -1 if the list is empty. FamilyChanged runs on both paths.
	''' </summary>
	Private Sub SetFamily(ByVal aFamily As Integer, Optional ByVal Disable As Boolean = False)
		For i As Integer = 0 To Me.FamilyComboBox.Items.Count - 1
			If Me.FamilyComboBox.Items(i) IsNot Nothing And CType(Me.FamilyComboBox.Items(i), ComboItem).Id.Equals(aFamily) Then
				Me.FamilyComboBox.SelectedIndex = i
                ' The combo stays enabled only when Disable is False and no fixed family was given
                ' through InitFamily.
                Me.FamilyComboBox.Enabled = Not Disable And (m_InitFamily = -1)
                FamilyChanged()
				Return
			End If
		Next

		If Me.FamilyComboBox.Items.Count > 0 Then
			Me.FamilyComboBox.SelectedIndex = 0
		Else
			Me.FamilyComboBox.SelectedIndex = -1
		End If
		FamilyChanged()
	End Sub

	''' <summary>
	''' Both the match and the fallback path refresh the elevation box from the saved elevations of
	''' the newly selected type before TypeIdChanged runs.
	''' </summary>
	Private Sub SetTypeId(ByVal aTypeId As String)
		For i As Integer = 0 To Me.TypeIdComboBox.Items.Count - 1
			If Me.TypeIdComboBox.Items(i) IsNot Nothing And CType(Me.TypeIdComboBox.Items(i), ComboItem).Id.Equals(aTypeId) Then
				Me.TypeIdComboBox.SelectedIndex = i
                Me.ElevationTextBox.Text = GetSaveElevation()
				TypeIdChanged()

				Return
			End If
		Next

		If Me.TypeIdComboBox.Items.Count > 0 Then
			Me.TypeIdComboBox.SelectedIndex = 0
		Else
			Me.TypeIdComboBox.SelectedIndex = -1
        End If
        Me.ElevationTextBox.Text = GetSaveElevation()
        TypeIdChanged()
    End Sub


    Protected Sub LoadFamily()
        FormSupport.LoadFamiliesToComboBox(FamilyComboBox, m_Type)
		SetFamily(m_SaveFamily)
    End Sub

    Protected Sub LoadTypeIds()
		FormSupport.LoadTypeIdsToComboBox(Me.TypeIdComboBox, Me.FamilyComboBox, m_Type, m_TypeIdFilterer)
		SetTypeId(m_SaveTypeId)
		' Selects the first type if the list has items but nothing ended up selected.
		If Me.TypeIdComboBox.Items.Count > 0 And -1 = Me.TypeIdComboBox.SelectedIndex Then
			Me.TypeIdComboBox.SelectedIndex = 0
			Me.ElevationTextBox.Text = GetSaveElevation()
		End If
	End Sub


    ''' <summary>
    ''' An empty value is allowed. Non-numeric text cancels leaving the box and shows an error,
    ''' while any valid state clears every error on the provider.
    ''' </summary>
    Private Sub ElevationTextBox_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles ElevationTextBox.Validating
        If Not ElevationTextBox.Text.Equals("") AndAlso Not FormSupport.CheckFloat(ElevationTextBox.Text, False) Then
            e.Cancel = True
            Me.ErrorProvider.SetError(ElevationTextBox, "Az értéknek számnak kell lennie")
        Else
            Me.ErrorProvider.Clear()
        End If
    End Sub

    ''' <summary>
    ''' Adds 0, 15, …, 345, which is 24 entries; 360 is excluded because the loop stops at g &lt;
    ''' 360.
    ''' </summary>
    Private Sub LoadAngles(ByVal c As System.Windows.Forms.ComboBox)
		Dim g As Double = 0

		Do While (g < 360)
			c.Items.Add(g)
			g += 15
		Loop
	End Sub

	''' <summary>
	''' Accepts 0 ≤ angle &lt; 360, so 360 is rejected and 359.9 passes.
	''' </summary>
	Private Sub CheckAngle(ByVal c As System.Windows.Forms.ComboBox, ByVal e As CancelEventArgs)


		Dim cuc As Double = CType(c.Text, Double)
        If cuc < 0 Or 360 <= cuc Then
            e.Cancel = True
            ErrorProvider.SetError(c,
                                   "A szög 0 és 360 fok közé kell essen!")
        End If
	End Sub

	''' <summary>
	''' Reloading on every family change keeps the type list limited to the selected family.
	''' </summary>
	Private Sub FamilyComboBox_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles FamilyComboBox.SelectedIndexChanged
		LoadTypeIds()
	End Sub

	Public Overridable Sub InitializeControls()
        FamilyLabel.Text = "Család:"
        TypeIdLabel.Text = "Típus:"
		ElevationLabel.Text = "Beillesztési magasság:"
    End Sub

    ''' <summary>
    ''' Checks the family first and then the type. The first failure focuses that combo, sets an
    ''' error and returns False without touching the shared saved state.
    ''' </summary>
    Public Overridable Function ValidatingControls() As Boolean
		Me.ErrorProvider.Clear()
		If Me.FamilyComboBox.SelectedIndex = -1 Then
			Me.FamilyComboBox.Select()
			Me.ErrorProvider.SetError(Me.FamilyComboBox,
						  "Kérem, adja meg a családot!")
			Return False
		End If

		If Me.TypeIdComboBox.SelectedIndex = -1 Then
			Me.TypeIdComboBox.Select()
			Me.ErrorProvider.SetError(Me.TypeIdComboBox,
						  "Kérem, adja meg a a Típus értékét!")
			Return False
		End If

		m_SaveFamily = Family
		m_SaveTypeId = TypeId

		SetSaveElevation()

        Return True

    End Function

    ''' <summary>
    ''' Returns the saved elevation for the current Type and DefaultHeight, or else the default
    ''' height as text. It returns an empty string when no type is selected.
    ''' </summary>
    Private Function GetSaveElevation() As String
        If Not Type Is Nothing Then

            If m_SaveElevations.ContainsKey(Type) Then
                Dim d As Dictionary(Of Double, Double) = m_SaveElevations.Item(Type)
                If d.ContainsKey(DefaultHeight) Then
                    Return d.Item(DefaultHeight).ToString
                End If
            End If

            Return DefaultHeight.ToString

        End If
        Return ""
    End Function
    ''' <summary>
    ''' Creates the inner dictionary the first time a Type is saved, then inserts or overwrites the
    ''' entry for the current default height.
    ''' </summary>
    Private Sub SetSaveElevation()
        If Not Type Is Nothing Then

            Dim d As Dictionary(Of Double, Double)

            If Not m_SaveElevations.ContainsKey(Type) Then
                d = New Dictionary(Of Double, Double)
                m_SaveElevations.Add(Type, d)
            End If
            d = m_SaveElevations.Item(Type)
            If d.ContainsKey(DefaultHeight) Then
                d.Item(DefaultHeight) = Elevation
            Else
                d.Add(DefaultHeight, Elevation)
            End If
            m_SaveElevations.Item(Type) = d
        End If
    End Sub


    Protected Overridable Sub InitializeObject(obj As Objects.NonPipe)
    End Sub
    Protected Overridable Sub ObjectCreated(obj As Objects.NonPipe)
    End Sub
    ''' <summary>
    ''' Activator.CreateInstance needs a parameterless constructor on the selected Type. The
    ''' subclass hook InitializeObject runs before the object's own CreateObject at p, and
    ''' ObjectCreated runs after it; Modified(doc) comes last.
    ''' </summary>
    Public Overridable Function CreateObject(doc As Autodesk.AutoCAD.ApplicationServices.Document, p As Autodesk.AutoCAD.Geometry.Point3d) As Objects.NonPipe
        Dim o As Objects.NonPipe = TryCast(Activator.CreateInstance(Type), Objects.NonPipe)
        o.Initialize(TypeId)
        InitializeObject(o)
        o.CreateObject(p)
        ObjectCreated(o)
		o.Modified(doc)
		Return o

	End Function

    Private Sub TypeIdComboBox_SelectedIndexChanged(sender As Object, e As System.EventArgs) Handles TypeIdComboBox.SelectedIndexChanged


        ' Tells the owning form about the new type, if one was set by Initialize.
        If Not m_Form Is Nothing Then
            m_Form.TypeIdChanged(Type, TypeId)
        End If

        Try

            Dim db As Database.Table = Database.DatabaseManager.Instance.Item("picture")
            Dim idx As Database.Table.Index = db.GetIndex("family_typeid_primary", "family", "typeid", "primary")
            ' The old image is detached before it is disposed, so the PictureBox never shows a
            ' disposed image.
            Dim oldImage As Image = PictureBox.Image
            PictureBox.Image = Nothing
            If oldImage IsNot Nothing Then oldImage.Dispose()
            ' Filters the picture table by the current family and type id, and the file name is
            ' read from the first matching record under the Picture folder of the application
            ' directory.
            idx.SetFilter(Family, TypeId, True)
            If idx.FilterDataSet.RecordCount > 0 Then
                Me.PictureBox.SizeMode = PictureBoxSizeMode.StretchImage
                Me.PictureBox.ClientSize = New Size(Me.PictureBox.ClientSize.Width, Me.PictureBox.ClientSize.Height)
                Me.PictureBox.Image = Image.FromFile(My.Application.Info.DirectoryPath & "\Picture\" & idx.FilterDataSet.Fields.FieldByName("filename").Value.ToString)
            End If

        Catch ex As Exception
            ' Any failure while looking up or loading the picture leaves the box empty instead of
            ' passing the exception on.
            PictureBox.Image = Nothing
        End Try
    End Sub
    ''' <summary>
    ''' Hook for subclasses, with an empty body here.
    ''' </summary>
    Public Overridable Sub BeforeCommit(obj As Objects.NonPipe)
    End Sub

    Private Sub PictureBox_DoubleClick(sender As Object, e As System.EventArgs) Handles PictureBox.DoubleClick

    End Sub
End Class
