' Tests of the licence record store (002) through Licencing.DatabaseManager, called as 004 calls it.
' The store is machine-wide (Mono's HKLM registry, files under the common folders), so each test uses
' a user name of its own and removes its traces afterwards.
Public Class DatabaseManagerTests
    Implements IDisposable

    ''' <summary>
    ''' xUnit makes a new instance for each test, so each test gets its own user name and its own
    ''' manager.
    ''' </summary>
    Private ReadOnly user As String = "LicDbTest" + Guid.NewGuid().ToString("N")
    Private ReadOnly db As New DatabaseManager

    ''' <summary>
    ''' The folder where the store keeps its per-user files; the tests read and alter those files
    ''' directly.
    ''' </summary>
    Private Shared ReadOnly Folder As String = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData), "ObleRix", "Licencing")

    ''' <summary>
    ''' Runs after each test. It deletes the user's registry value and its Prov value (False: no
    ''' error if absent), then every file named after the user, in subfolders too, under both
    ''' folders.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        Dim key As RegistryKey = Registry.LocalMachine.CreateSubKey("Software\ObleRix\Licencing")
        key.DeleteValue(user, False)
        key.CreateSubKey("Prov").DeleteValue(user, False)
        For Each d As String In {Environment.GetFolderPath(Environment.SpecialFolder.System) + "\ldfs", Folder}
            If Directory.Exists(d) Then
                For Each f As String In Directory.GetFiles(d, user + ".*", SearchOption.AllDirectories)
                    File.Delete(f)
                Next
            End If
        Next
    End Sub

    <Fact>
    Public Sub Authenticate_CreatesUserThenChecksPassword()
        Assert.True(db.Authenticate(user, "secret"))
        ' A fresh manager accepts the same password, so the first Authenticate created the user in
        ' the shared store and not just in memory.
        Assert.True(New DatabaseManager().Authenticate(user, "secret"))
        Assert.False(New DatabaseManager().Authenticate(user, "wrong"))
    End Sub

    <Fact>
    Public Sub SaveSafe_RoundTripsEncrypted()
        db.Authenticate(user, "secret")
        db.SaveSafe("<Licence>record</Licence>")
        Assert.Equal("<Licence>record</Licence>", db.LoadSafe())
        ' The mirror file on disk must not contain the plain text that was saved.
        Assert.DoesNotContain("record", File.ReadAllText(Path.Combine(Folder, user + ".dbf")))
    End Sub

    <Fact>
    Public Sub LoadSafe_OfNewUserIsEmpty()
        db.Authenticate(user, "secret")
        Assert.Equal("", db.LoadSafe())
    End Sub

    <Fact>
    Public Sub Prov_AppendsRollsOverAndClears()
        db.Authenticate(user, "secret")
        ' About 100000 characters fill the first log file, so the next appends must roll over into
        ' a second file, ".1.dbf".
        Dim big As New String("x"c, 100000)
        db.AddProv(big)
        db.AddProv("<P/>")
        db.AddProv("<Q/>")
        Assert.True(File.Exists(Path.Combine(Folder, "Prov", user + ".1.dbf")))
        ' LoadProv joins the files in order, giving the big entry followed by "<P/><Q/>".
        Assert.Equal(big + "<P/><Q/>", db.LoadProv())
        Assert.False(db.CheckProvBreach())
        db.ClearProv()
        Assert.Equal("", db.LoadProv())
        Assert.False(db.CheckProvBreach())
    End Sub

    <Fact>
    Public Sub CheckBreach_SeesChangedMirrorUntilCleared()
        db.Authenticate(user, "secret")
        db.SaveSafe("record")
        Assert.False(db.CheckBreach())
        ' Overwriting the mirror file by hand must be noticed as a breach.
        File.WriteAllText(Path.Combine(Folder, user + ".dbf"), "changed")
        Assert.True(db.CheckBreach())
        db.ClearBreach()
        Assert.False(db.CheckBreach())
        ' After ClearBreach the record saved earlier still loads unchanged.
        Assert.Equal("record", db.LoadSafe())
    End Sub

    <Fact>
    Public Sub CheckProvBreach_SeesChangedLogUntilCleared()
        db.Authenticate(user, "secret")
        db.AddProv("<P/>")
        ' Text appended straight into the first log file, outside AddProv, must be seen as a log
        ' breach.
        File.AppendAllText(Path.Combine(Folder, "Prov", user + ".0.dbf"), "<Q/>")
        Assert.True(db.CheckProvBreach())
        db.ClearProvBreach()
        ' ClearProvBreach and ClearProv are both called before a clean check is expected.
        db.ClearProv()
        Assert.False(db.CheckProvBreach())
    End Sub

    <Fact>
    Public Sub CreateUser_IsCheckedAndEnumerated()
        ' CheckUser, CreateUser and Enumerate are shared members and need no Authenticate.
        Assert.False(DatabaseManager.CheckUser(user))
        DatabaseManager.CreateUser(user, "secret")
        Assert.True(DatabaseManager.CheckUser(user))
        Assert.Contains(user, DatabaseManager.Enumerate())
    End Sub

    <Fact>
    Public Sub Members_BeforeAuthenticate_ThrowNotLogin()
        ' Any instance member called before Authenticate throws a plain Exception.
        Assert.Throws(Of Exception)(Sub() db.LoadSafe())
    End Sub

End Class
