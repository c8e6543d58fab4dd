Namespace Database

#Region "Adatbázis kezelő"
    ''' <summary>
    ''' The plug-in's catalogue database, one instance for the program. Deserialize reads every
    ''' catalogue table from the Catalogue folder next to the plug-in: one file per table, named
    ''' after the table, with a header line of "field:Type" cells (Type is a System type name:
    ''' Int32, Double, String, Boolean) and one line per record, cells separated by ";" and numbers
    ''' written with a decimal point. An empty cell is Nothing. The n-th record of a file gets
    ''' RecordID n, which the "rec_no" field of a child table (such as "connectivity.connid" or
    ''' "coupling.system") refers to.
    ''' User tables (usersettings_*, laminatedstructures, laminatedstructuresdetails, openings) are
    ''' written by SerializeUserTables with the tables' own serialization into UserFolder, one
    ''' "name.bin" a table, and read back by the first Deserialize. A user table that has no such
    ''' file yet starts from Catalogue\User\name.csv.
    ''' Table names are matched without regard to case.
    ''' </summary>
    Public Class DatabaseManager

        Private Shared s_Instance As DatabaseManager = Nothing

        'Táblák gyűjteménye (kulcs: a tábla neve, kis- és nagybetű nem számít)
        Public Class TableCollection
            Inherits System.Collections.ObjectModel.KeyedCollection(Of String, Table)
            Public Sub New()
                MyBase.New(StringComparer.OrdinalIgnoreCase)
            End Sub
            Protected Overrides Function GetKeyForItem(ByVal item As Table) As String
                Return (item.Name)
            End Function
        End Class

        Private m_Tables As New TableCollection
        Private m_UserTables As New TableCollection
        Private m_UserFolder As String = IO.Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData), "WeltaVex")

        Public Shared ReadOnly Property Instance() As DatabaseManager
            Get
                If s_Instance Is Nothing Then s_Instance = New DatabaseManager
                Return (s_Instance)
            End Get
        End Property

        'Az adatbázis elengedése kilépéskor
        Public Shared Sub Close()
            s_Instance = Nothing
        End Sub

        'Katalógus tábla név szerint (Nothing, ha nincs ilyen)
        Default Public ReadOnly Property Item(ByVal name As String) As Table
            Get
                If m_Tables.Contains(name) Then Return (m_Tables(name))
                Return (Nothing)
            End Get
        End Property

        Public ReadOnly Property Tables() As TableCollection
            Get
                Return (m_Tables)
            End Get
        End Property

        Public Function GetTable(ByVal name As String) As Table
            Return (Item(name))
        End Function

        Public Function CreateDataSet(ByVal name As String) As Table
            Return (Item(name))
        End Function

        Public ReadOnly Property countries() As Table
            Get
                Return (Item("countries"))
            End Get
        End Property

        Public Shared ReadOnly Property FLOORHEATINGMIXING() As Table
            Get
                Return (Instance("floorheatingmixing"))
            End Get
        End Property

        Public Shared ReadOnly Property MANIFOLDBOX() As Table
            Get
                Return (Instance("manifoldbox"))
            End Get
        End Property

        'Futás közben létrehozott (üres, zárt) tábla
        Public Function AddTable(ByVal name As String) As Table
            If m_Tables.Contains(name) Then m_Tables.Remove(name)
            Dim t As New Table(name)
            m_Tables.Add(t)
            Return (t)
        End Function

        'Felhasználói tábla név szerint (Nothing, ha nincs ilyen)
        Public Function UserTable(ByVal name As String) As Table
            If m_UserTables.Contains(name) Then Return (m_UserTables(name))
            Return (Nothing)
        End Function

        Public Function AddUserTable(ByVal name As String) As Table
            If m_UserTables.Contains(name) Then m_UserTables.Remove(name)
            Dim t As New Table(name)
            m_UserTables.Add(t)
            Return (t)
        End Function

        'A felhasználói táblák mappája
        Public Property UserFolder() As String
            Get
                Return (m_UserFolder)
            End Get
            Set(ByVal value As String)
                m_UserFolder = value
            End Set
        End Property

        'Típus megnevezése a típuskód (typeid) alapján a namelang táblából; ha nincs, maga a kód.
        Public Function GetTypeNameById(ByVal id As Object) As String
            If id Is Nothing Then Return ("")
            Dim t As Table = Item("namelang")
            If t IsNot Nothing Then
                Dim idx As Table.Index = t.GetIndex("typeid", "typeid")
                idx.SetFilter(id.ToString)
                If idx.FilterDataSet.RecordCount > 0 Then
                    idx.FilterDataSet.First()
                    Dim v As Object = idx.FilterDataSet.Fields.FieldByName("hun").Value
                    If v IsNot Nothing Then Return (v.ToString)
                End If
            End If
            Return (id.ToString)
        End Function

        '================================================================================
        'Betöltés, mentés --------------------------------------------------------------
        '================================================================================
        Public Sub Deserialize()
            Dim dir As String = IO.Path.Combine(IO.Path.GetDirectoryName(GetType(DatabaseManager).Assembly.Location), "Catalogue")
            m_Tables.Clear()
            For Each f As String In IO.Directory.GetFiles(dir, "*.csv")
                m_Tables.Add(ReadTable(f))
            Next
            'A felhasználói táblákat csak az első betöltés olvassa be, a futás közbeni módosítások megmaradnak.
            If m_UserTables.Count > 0 Then Return
            If IO.Directory.Exists(m_UserFolder) Then
                Dim bf As New System.Runtime.Serialization.Formatters.Binary.BinaryFormatter
                For Each f As String In IO.Directory.GetFiles(m_UserFolder, "*.bin")
                    Using s As IO.Stream = IO.File.OpenRead(f)
                        m_UserTables.Add(CType(bf.Deserialize(s), Table))
                    End Using
                Next
            End If
            For Each f As String In IO.Directory.GetFiles(IO.Path.Combine(dir, "User"), "*.csv")
                If Not m_UserTables.Contains(IO.Path.GetFileNameWithoutExtension(f)) Then m_UserTables.Add(ReadTable(f))
            Next
        End Sub

        Public Sub SerializeUserTables()
            IO.Directory.CreateDirectory(m_UserFolder)
            Dim bf As New System.Runtime.Serialization.Formatters.Binary.BinaryFormatter
            For Each t As Table In m_UserTables
                Using s As IO.Stream = IO.File.Create(IO.Path.Combine(m_UserFolder, t.Name & ".bin"))
                    bf.Serialize(s, t)
                End Using
            Next
        End Sub

        'Egy katalógus fájl beolvasása nyitott táblába
        Private Shared Function ReadTable(ByVal path As String) As Table
            Dim t As New Table(IO.Path.GetFileNameWithoutExtension(path))
            Dim lines() As String = IO.File.ReadAllLines(path, System.Text.Encoding.UTF8)
            Dim head() As String = lines(0).Split(";"c)
            For Each h As String In head
                Dim p() As String = h.Split(":"c)
                t.Fields.Add(p(0).Trim, Type.GetType("System." & p(1).Trim, True))
            Next
            t.Open()
            Dim n As Integer = 0
            For r As Integer = 1 To lines.Length - 1
                If lines(r).Trim = "" Then Continue For
                Dim cells() As String = lines(r).Split(";"c)
                t.Insert()
                n += 1
                t.RecordBuffer.RecordID = n
                For i As Integer = 0 To Math.Min(cells.Length, head.Length) - 1
                    If cells(i) <> "" Then
                        Dim f As Field = t.Fields(i)
                        f.Value = Convert.ChangeType(cells(i), f.DataType, Globalization.CultureInfo.InvariantCulture)
                    End If
                Next
                t.Post()
            Next
            t.First()
            Return (t)
        End Function
        '================================================================================

    End Class
#End Region

End Namespace
