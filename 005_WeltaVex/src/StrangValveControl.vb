' Lets the user pick a piping system for a valve type and writes that system onto the created
' equipment and each of its connections. Whenever the type changes, the current choice is stored
' in a shared field, the system list is rebuilt for the new type, and the stored id is selected
' again. Because the field is shared, a new control starts with the last system used.
Imports WeltaVex.Objects

Public Class StrangValveControl
    Inherits EQFittingBaseUserControl

    Private Shared saveSystem As Integer = 2

    Public ReadOnly Property Sys() As Integer
        Get
            Return FormSupport.GetComboValueInt(SystemComboBox)
        End Get
    End Property

    Protected Overrides Sub TypeIdChanged()
        ' Saved before LoadSystems clears the list; without this the current choice would be lost
        ' on a type change.
        If SystemComboBox.SelectedIndex >= 0 Then saveSystem = Sys
        LoadSystems()
        MyBase.TypeIdChanged()
    End Sub

    Public Overrides Function CreateObject(ByVal doc As Autodesk.AutoCAD.ApplicationServices.Document, p As Autodesk.AutoCAD.Geometry.Point3d) As Objects.NonPipe
        ' Returns Nothing when the configured type is not an Equipment.
        Dim o As Equipment = TryCast(Activator.CreateInstance(Type), Equipment)
        If o IsNot Nothing Then
            saveSystem = Sys
            o.Initialize(TypeId)
            o.SetValue("System", Sys)
            o.CreateObject(p, doc, "0")

            For i As Integer = 0 To o.ConnectionCount - 1
                o(i).SetValue("System", Sys)
            Next
        End If

        Return o
    End Function

    Private Sub LoadSystems()
        SystemComboBox.Items.Clear()

        If TypeIdComboBox.SelectedItem IsNot Nothing Then
            Dim t As FormSupport.TagStruct = DirectCast(DirectCast(TypeIdComboBox.SelectedItem, ComboItem).Tag, FormSupport.TagStruct)

            ' The per-type table is named from the lowercased type name plus ".system". Its rows
            ' are filtered by the type's record number and joined to the system table by id to get
            ' localized names.
            Dim tb As Database.Table = Database.DatabaseManager.Instance(t.Type.Name.ToLower & ".system")
            Dim tbsys = Database.DatabaseManager.Instance("system")

            If tb IsNot Nothing And tbsys IsNot Nothing Then
                Dim idx As Database.Table.Index = tb("rec_no")

                If idx Is Nothing Then
                    idx = tb.AddIndex("rec_no")
                    idx.AddField("rec_no")
                End If

                idx.SetFilter(t.RecID)
                Dim ds As Database.DataSetBase = Database.DatabaseSupport.LookupDataSet(idx.FilterDataSet, "id", tbsys, "id", "name")
                ds.First()

                While Not ds.Eof()
                    Dim listItem As New ComboItem(ds.Fields.FieldByName("id").Value, ds.Fields.FieldByNameLang("name").Value.ToString())
                    SystemComboBox.Items.Add(listItem)
                    ds.Next()
                End While

            End If

        End If

        SetSystem(saveSystem)

    End Sub

    ''' <summary>
    ''' If the id is absent, the first item is selected: a saved 2 with list ids 1 and 3 selects 1.
    ''' An empty list leaves no selection.
    ''' </summary>
    Private Sub SetSystem(ByVal aSystem As Integer)
        For i As Integer = 0 To (SystemComboBox.Items.Count - 1)
            If Not SystemComboBox.Items.Item(i) Is Nothing And DirectCast(SystemComboBox.Items.Item(i), ComboItem).Id.Equals(aSystem) Then
                SystemComboBox.SelectedIndex = i
                Return
            End If
        Next

        If SystemComboBox.Items.Count > 0 Then
            SystemComboBox.SelectedIndex = 0
        Else
            SystemComboBox.SelectedIndex = -1
        End If
    End Sub

    Private Sub onLoaded(sender As Object, e As System.EventArgs) Handles Me.Load
        TypeIdChanged()
        FormSupport.SetComboValue(SystemComboBox, saveSystem)
    End Sub
End Class
