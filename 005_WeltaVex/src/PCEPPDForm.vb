' A dialog that lets the user pick a system, a connectivity and a diameter from three linked combo
' boxes, then writes those picks onto a drawing wrapper. On load, CreateSCD builds two lookup
' tables once per database from the water, soil and vacuum pipe tables. Choosing a system fills
' the connectivity list from system_connectivity, and choosing a connectivity fills the diameter
' list from system_connectivity_diameter. Shared fields keep the last picks, so the next instance
' of the form reopens with them. Run shows the form modally, pushes the three values through a
' SetValue method found by reflection, and then marks the document modified.
Option Compare Text

#Region " Imports "
Imports System.Windows.Forms
Imports ACE = Autodesk.AutoCAD.EditorInput
Imports ACApp = Autodesk.AutoCAD.ApplicationServices.Application
Imports WeltaVex.Database
Imports WeltaVex.Objects
#End Region

Public Class PCEPPDForm
    Inherits System.Windows.Forms.Form
    Implements Drawing.PostDrawingIntf

#Region " Constant "
	''' <summary>
	''' Names of the derived lookup tables. CreateSCD skips building both tables when the first one
	''' already exists, and the event handlers look the tables up by these names.
	''' </summary>
	Public Const TABLE_SC As String = "system_connectivity"
	Public Const TABLE_SCD As String = "system_connectivity_diameter"
#End Region

#Region " Variables "
    ''' <summary>
    ''' These fields are Shared, so they outlive one form and restore the last choice in the next
    ''' one. Each is updated when its combo gets a selection, and again when the form closes with
    ''' OK.
    ''' </summary>
    Private Shared SaveSystem As Integer
	Private Shared m_SaveConnectivity As Integer
	Private Shared m_SaveDiameter As String
#End Region

#Region " Methods "
	''' <summary>
	''' Returns Cancel without touching the wrapper if the dialog is not confirmed or if the
	''' wrapper's type lacks an interface named IBackDoorUpdateable. The setter is found by name
	''' with a (String, Object) signature and invoked on the wrapper itself. SetValues then lets a
	''' derived form push more keys through the same MethodInfo before Modified is raised for the
	''' current document.
	''' </summary>
	Public Function Run(ByVal w As Wrapper) As System.Windows.Forms.DialogResult Implements Drawing.PostDrawingIntf.Run
		If DialogResult.OK <> VersionShift.ShowModal(Me, True) Then
            Return DialogResult.Cancel
        End If

        Dim t As Type = w.GetType().GetInterface("IBackDoorUpdateable")
        If t Is Nothing Then
			Return DialogResult.Cancel
		End If

        Dim m As System.Reflection.MethodInfo = t.GetMethod("SetValue", New System.Type() {GetType(System.String), GetType(Object)})
        m.Invoke(w, New Object() {"System", Sys})
        m.Invoke(w, New Object() {"Connectivity", Connectivity})
        m.Invoke(w, New Object() {"Diameter", Diameter})
        SetValues(w, m)

        w.Modified(Drawing.DrawingManager.Instance.Document)
		Return DialogResult.OK
	End Function

	''' <summary>
	''' Empty hook that Run calls after the three standard keys are set. Overrides receive the
	''' wrapper and the reflected SetValue method so they can add their own values.
	''' </summary>
	Protected Overridable Sub SetValues(ByVal w As Wrapper, ByVal miSetValue As System.Reflection.MethodInfo)
	End Sub

#Region " Properties "
	''' <summary>
	''' Read by Run after the dialog has returned OK, and by the closing handler to remember the
	''' choice.
	''' </summary>
	Public ReadOnly Property Sys() As Integer
		Get
			Return FormSupport.GetComboValueInt(SystemComboBox)
		End Get
	End Property

	Public ReadOnly Property Connectivity() As Integer
		Get
			Return FormSupport.GetComboValueInt(ConnectivityComboBox)
		End Get
	End Property

	Public ReadOnly Property Diameter() As String
		Get
			Return FormSupport.GetComboValueStr(DiameterComboBox)
		End Get
	End Property
#End Region
	' Rendszer, kapcsolatszám, átmérő táblák létrehozása
	Private Sub InnerCreateSCD(ByVal prfx As String, ByRef dict As Dictionary(Of Integer, Dictionary(Of Integer, List(Of String))))
        ' Walks every pipe of one prefix and, for each system record linked to it through rec_no,
        ' adds the pipe's diameter under both end connectivities of that system. The dict is
        ' shared across prefixes, so the results of several prefixes merge. When the prefix has no
        ' pipe.system table, the method returns and leaves dict unchanged. Example: a pipe with
        ' connectivity0 2, connectivity1 3 and diameter "110" that is linked to system 5 puts
        ' "110" in dict(5)(2) and in dict(5)(3).
        Dim ts As Table = DatabaseManager.Instance(prfx & "pipe.system")
        If ts Is Nothing Then
            Return
        End If

        ' The rec_no index is created on first use so that the per-pipe filter below can find the
        ' linked system rows.
        Dim pis As Table.Index = ts("rec_no")
        If pis Is Nothing Then
            pis = ts.AddIndex("rec_no")
            pis.AddField("rec_no")
        End If

        Dim tp As Table = DatabaseManager.Instance(prfx & "pipe")
        tp.First()
        While Not tp.Eof()
            ' Aktuális cső valamely rendszer első kapcsolatszáma
            pis.SetFilter(tp.Fields.RecordID)
            pis.FilterDataSet.First()
            ' connectivity0 is read once per pipe and reused for every system linked to that pipe.
            Dim conn As Integer = CInt(tp.Fields.FieldByName("connectivity0").Value)
            While Not pis.FilterDataSet.Eof()
                ' Rendszer, kapcsolatszám ellenőrzése
                Dim sysId As Integer = CInt(pis.FilterDataSet.Fields.FieldByName("id").Value)
                Dim dc As Dictionary(Of Integer, List(Of String))
                If Not dict.ContainsKey(sysId) Then
                    dc = New Dictionary(Of Integer, List(Of String))
                    dict.Add(sysId, dc)
                Else
                    dc = dict.Item(sysId)
                End If

                Dim dia As List(Of String)
                If Not dc.ContainsKey(conn) Then
                    dia = New List(Of String)
                    dc.Add(conn, dia)
                Else
                    dia = dc.Item(conn)
                End If

                ' Átmérő ellenőrzése
                Dim d As String = CStr(tp.Fields.FieldByName("diameter").Value)
                ' Contains keeps each diameter only once per system and connectivity, however many
                ' pipes share it.
                If Not dia.Contains(d) Then
                    dia.Add(d)
                End If

                ' Rendszer, kapcsolatszám ellenőrzése
                ' Ha a cső végpontjai, a kapcsolatszámai különböznek
                Dim conn2 As Integer = CInt(tp.Fields.FieldByName("connectivity1").Value)
                If conn2 <> conn Then
                    ' Kapcsolatszám keresése
                    If Not dc.ContainsKey(conn2) Then
                        dia = New List(Of String)
                        dc.Add(conn2, dia)
                    Else
                        dia = dc.Item(conn2)
                    End If

                    ' Átmérő ellenőrzése
                    If Not dia.Contains(d) Then
                        dia.Add(d)
                    End If
                End If

                pis.FilterDataSet.Next()
            End While

            tp.Next()
        End While
    End Sub

    ''' <summary>
    ''' Runs its build only once per database. If system_connectivity already exists, both tables
    ''' are taken as built and nothing is recomputed. Otherwise it gathers the nested map from the
    ''' three pipe prefixes, then writes one system_connectivity row per system and connectivity
    ''' pair and one system_connectivity_diameter row per diameter.
    ''' </summary>
    Private Sub CreateSCD()
        If DatabaseManager.Instance.Tables.Contains(TABLE_SC) Then
            Return
        End If

        ' Rendszer, kapcsolatszám tábla létrehozása
        Dim sct As Table = DatabaseManager.Instance.AddTable(TABLE_SC)
        sct.Fields.Add("systemid", GetType(Integer))
        sct.Fields.Add("connectivityid", GetType(Integer))
        sct.Fields.Add("connectivityname", GetType(String))

        ' Rendszer, kapcsolatszám, átmérő tábla létrehozása
        Dim scdt As Table = DatabaseManager.Instance.AddTable(TABLE_SCD)
        scdt.Fields.Add("systemid", GetType(Integer))
        scdt.Fields.Add("connectivityid", GetType(Integer))
        scdt.Fields.Add("diameter", GetType(String))

        ' Rendszer - kapcsolatszám - átmérő asszociatív lista létrehozása
        Dim lsd As Dictionary(Of Integer, Dictionary(Of Integer, List(Of String))) = New Dictionary(Of Integer, Dictionary(Of Integer, List(Of String)))
        InnerCreateSCD("water", lsd)
        InnerCreateSCD("soil", lsd)
        InnerCreateSCD("vacuum", lsd)

        sct.Open()
        scdt.Open()
        ' Rendszerek végigjárása
        For Each sid As Integer In lsd.Keys
            Dim diadict As Dictionary(Of Integer, List(Of String)) = lsd.Item(sid)
            ' Kapcsolatszámok végigjárása
            For Each cid As Integer In diadict.Keys
                'Rendszer - kapcsolatszám rekord létrehozása
                sct.Insert()
                sct.Fields.FieldByName("systemid").Value = sid
                sct.Fields.FieldByName("connectivityid").Value = cid
                sct.Post()

                ' Átmérők sorbarendezése
                diadict.Item(cid).Sort()
                ' Átmérők végigjárása
                For Each dia As String In diadict.Item(cid)
                    ' Diameters are strings, so the sort above is textual: "32", "110" and "50"
                    ' come out as "110", "32", "50".
                    scdt.Insert()
                    scdt.Fields.FieldByName("systemid").Value = sid
                    scdt.Fields.FieldByName("connectivityid").Value = cid
                    scdt.Fields.FieldByName("diameter").Value = dia
                    scdt.Post()
                Next
            Next
        Next

        ' Indexes are added only after all rows are posted. The combo handlers also add the same
        ' indexes themselves when they are absent.
        Dim si As Table.Index = sct.AddIndex("systemid")
        si.AddField("systemid")

        si = scdt.AddIndex("systemid_connectivityid")
        si.AddField("systemid")
        si.AddField("connectivityid")
    End Sub
#End Region

#Region " Form methods "
	''' <summary>
	''' CreateSCD must run before the system list is filled, because selecting a system makes its
	''' handler filter system_connectivity. The saved system id is then restored into the combo.
	''' </summary>
	Private Sub PublicConnectionEndPointPtDForm_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        SystemLabel.Text = "Rendszer"
        ConnectivityLabel.Text = "Kapcsolhatóság"
        DiameterLabel.Text = "Átmérő"

        CreateSCD()

        FormSupport.FillComboBox(SystemComboBox, "publicconnection.system0", "id", "system", True)
        FormSupport.SetComboValue(SystemComboBox, SaveSystem)

        OKBtn.Text = "OK"
        CancelBtn.Text = "Mégsem"

        Me.Text = "Közműcsatlakozás beállítások"
    End Sub

	''' <summary>
	''' Validation applies only when closing with OK. OrElse stops at the first check that returns
	''' True, so later combos are not checked in that pass, and any True cancels the close. On
	''' success, the current picks are saved for the next instance.
	''' </summary>
	Private Sub PublicConnectionEndPointPtDForm_FormClosing(sender As Object, e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing
		If DialogResult <> Windows.Forms.DialogResult.OK Then
			Exit Sub
		End If

        If FormSupport.CheckComboBox(ErrorProvider, SystemComboBox, "A rendszernek értéket kell adni!") OrElse _
            FormSupport.CheckComboBox(ErrorProvider, ConnectivityComboBox, "A kapcsolatnak értéket kell adni!") OrElse _
             FormSupport.CheckComboBox(ErrorProvider, DiameterComboBox, "Az átmérőnek értéket kell adni!") Then
            e.Cancel = True
        Else
            SaveSystem = Sys
			m_SaveConnectivity = Connectivity
			m_SaveDiameter = Diameter
			ErrorProvider.Clear()
        End If
	End Sub
#End Region

#Region " Control events "
	''' <summary>
	''' The saved id is updated only when an item is selected. Clearing the list to no selection
	''' therefore keeps the remembered value, which SetComboValue can restore after the refill. The
	''' connectivity list is emptied first, so it stays empty when no system is selected.
	''' </summary>
	Private Sub SystemComboBox_SelectedIndexChanged(sender As Object, e As EventArgs) Handles SystemComboBox.SelectedIndexChanged
		If Not SystemComboBox.SelectedItem Is Nothing Then
            SaveSystem = CInt(CType(SystemComboBox.SelectedItem, ComboItem).Id)
		End If
		ConnectivityComboBox.Items.Clear()
		If SystemComboBox.SelectedIndex = -1 Then
			Exit Sub
		End If
        Dim ts As Table = DatabaseManager.Instance(TABLE_SC)
        Dim ind As Table.Index = ts("systemid")
		If ind Is Nothing Then
            ind = ts.AddIndex("systemid")
            ind.AddField("systemid")
        End If
        ' Filters system_connectivity by the selected system id to list that system's
        ' connectivities, then reselects the saved one.
        ind.SetFilter(CType(SystemComboBox.SelectedItem, ComboItem).Id)
        FormSupport.FillComboBox(ConnectivityComboBox, ind.FilterDataSet, "connectivityid", "connectivity", "", True)
        FormSupport.SetComboValue(ConnectivityComboBox, m_SaveConnectivity)
	End Sub

    ''' <summary>
    ''' Both a system and a connectivity must be selected to filter the diameter table through the
    ''' composite index; otherwise the diameter list stays empty. As with the system combo, the
    ''' saved id survives a cleared list.
    ''' </summary>
    Private Sub ConnectivityComboBox_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ConnectivityComboBox.SelectedIndexChanged
		If Not ConnectivityComboBox.SelectedItem Is Nothing Then
            m_SaveConnectivity = CInt(CType(ConnectivityComboBox.SelectedItem, ComboItem).Id)
		End If
		DiameterComboBox.Items.Clear()
		If ConnectivityComboBox.SelectedIndex = -1 OrElse SystemComboBox.SelectedIndex = -1 Then
			Exit Sub
		End If
        Dim scd As Table = DatabaseManager.Instance(TABLE_SCD)
        Dim ind As Table.Index = scd("systemid_connectivityid")
        If ind Is Nothing Then
            ind = scd.AddIndex("systemid_connectivityid")
            ind.AddField("systemid")
            ind.AddField("connectivityid")
        End If
        ind.SetFilter(CInt(CType(SystemComboBox.SelectedItem, ComboItem).Id), CInt(CType(ConnectivityComboBox.SelectedItem, ComboItem).Id))
        FormSupport.FillComboBox(DiameterComboBox, ind.FilterDataSet, "diameter", Nothing, "", True)
        FormSupport.SetComboValue(DiameterComboBox, m_SaveDiameter)
	End Sub

	''' <summary>
	''' Keeps the diameter pick in the shared field so it can be restored when the list is refilled
	''' or the form reopens.
	''' </summary>
	Private Sub DiameterComboBox_SelectedIndexChanged(sender As Object, e As EventArgs) Handles DiameterComboBox.SelectedIndexChanged
		If Not DiameterComboBox.SelectedItem Is Nothing Then
            m_SaveDiameter = CStr(CType(DiameterComboBox.SelectedItem, ComboItem).Id)
        End If
	End Sub
#End Region

End Class
