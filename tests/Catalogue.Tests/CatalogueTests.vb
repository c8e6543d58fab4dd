' The catalogue database as the jobs use it: tables loaded from the files next to the plug-in,
' user tables saved at quit and read back at the next start, and the dataset rules under them.
Public Class CatalogueTests

    ' A started plug-in: a new database whose user tables live in a folder of the test's own.
    Private Shared Function Start(ByVal folder As String) As DatabaseManager
        DatabaseManager.Close()
        DatabaseManager.Instance.UserFolder = folder
        DatabaseManager.Instance.Deserialize()
        Return DatabaseManager.Instance
    End Function

    Private Shared Function NewFolder() As String
        Return IO.Path.Combine(IO.Path.GetTempPath(), "catalogue-" & Guid.NewGuid().ToString("N"))
    End Function

    <Fact>
    Public Sub PipeLookupOfTheDrawPipeJobReturnsTheCatalogueRow()
        Dim db As DatabaseManager = Start(NewFolder())
        Dim fam As Table.Index = db("pipefamily").GetIndex("familyid", "familyid")
        fam.SetFilter(1)
        Dim pipes As Table = db(CStr(fam.FilterDataSet.Fields.FieldByName("table").Value))
        Dim idx As Table.Index = pipes.GetIndex("family_diameter", "family", "diameter")
        idx.SetFilter(1, "20")
        Assert.Equal(1, idx.FilterDataSet.RecordCount)
        Assert.Equal(13.2, CDbl(idx.FilterDataSet.Fields.FieldByName("innerdiameter").Value))
        Assert.Equal("Könyök 90° 20", db.GetTypeNameById("PPR-E90-20"))
    End Sub

    ' A fitting's systems are the rows of "<table>.system" whose rec_no is the fitting row's RecordID.
    <Fact>
    Public Sub ChildTableRowsReferToTheRecordIdOfTheirCatalogueRow()
        Dim db As DatabaseManager = Start(NewFolder())
        Dim elbow As Table.Index = db("elbow").GetIndex("typeid", "typeid")
        elbow.SetFilter("HT-E87-110")
        Dim systems As Table.Index = db("elbow.system").GetIndex("rec_no", "rec_no")
        systems.SetFilter(elbow.FilterDataSet.Fields.RecordID)
        Assert.Equal(1, systems.FilterDataSet.RecordCount)
        Assert.Equal(5, systems.FilterDataSet.Fields.FieldByName("id").Value)
    End Sub

    <Fact>
    Public Sub UserTableIsWrittenAtQuitAndReadBackAtTheNextStart()
        Dim folder As String = NewFolder()
        Dim t As Table = Start(folder).UserTable("openings")
        t.Insert()
        t.Fields.FieldByName("id").Value = 9
        t.Fields.FieldByName("name").Value = "Ablak 60x60"
        t.Post()
        DatabaseManager.Instance.SerializeUserTables()

        t = Start(folder).UserTable("openings")
        Dim idx As Table.Index = t.GetIndex("id", "id")
        ' A record added after the load must not take the number of a loaded one.
        t.Insert()
        t.Fields.FieldByName("id").Value = 10
        t.Post()
        idx.SetFilter(9)
        Assert.Equal("Ablak 60x60", idx.FilterDataSet.Fields.FieldByName("name").Value)
        Assert.Equal(5, t.RecordCount)
        IO.Directory.Delete(folder, True)
    End Sub

    ' Cancel of an edit made through a filtered view puts the old record back in the table and in its index.
    <Fact>
    Public Sub CancelledEditThroughAFilterLeavesTableAndIndexAsTheyWere()
        Dim t As Table = Start(NewFolder())("roomtype")
        Dim idx As Table.Index = t.GetIndex("id", "id")
        idx.SetFilter(3)
        idx.FilterDataSet.First()
        idx.FilterDataSet.Edit()
        idx.FilterDataSet.Fields.FieldByName("temperature").Value = 30.0
        idx.FilterDataSet.Cancel()
        idx.SetFilter(3)
        Assert.Equal(24.0, idx.FilterDataSet.Fields.FieldByName("temperature").Value)
        Assert.Equal(DataSetBase.DataSetState.Browse, t.State)
    End Sub

    <Fact>
    Public Sub PostedEditIsFoundUnderItsNewKeyOnly()
        Dim t As Table = Start(NewFolder())("siting")
        Dim idx As Table.Index = t.GetIndex("id", "id")
        idx.SetFilter(8)
        idx.FilterDataSet.First()
        idx.FilterDataSet.Edit()
        idx.FilterDataSet.Fields.FieldByName("id").Value = 18
        idx.FilterDataSet.Post()
        idx.SetFilter(8)
        Assert.Equal(0, idx.FilterDataSet.RecordCount)
        idx.SetFilter(18)
        Assert.Equal(315, idx.FilterDataSet.Fields.FieldByName("degree").Value)
    End Sub

    <Fact>
    Public Sub RequiredFieldReadOnlyDatasetAndStateAreEnforced()
        Dim t As Table = Start(NewFolder())("countries")
        t.Fields.FieldByName("name").Required = True
        t.Insert()
        Assert.Throws(Of EDataSetNotBrowse)(Sub() t.Edit())
        Assert.Throws(Of EFieldMustHaveValue)(Sub() t.Post())
        t.Cancel()
        Assert.Equal(5, t.RecordCount)
        t.Writeable = False
        Assert.Throws(Of ECanNotModifyReadOnlyDataset)(Sub() t.Insert())
        t.Close()
        Assert.Throws(Of EDataSetNotOpened)(Sub() t.First())
    End Sub

End Class
