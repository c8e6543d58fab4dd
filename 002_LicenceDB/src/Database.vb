' Stores per-user licence data on disk in two forms: an append-only text log split across numbered
' files, and a binary record mirrored into two directories. ProvHandler names log files user.N.dbf
' in one folder. It appends to the highest-numbered file, starts a new one once that file reaches
' cutSize bytes, and reads the whole log back in id order. SafeHandler writes the same bytes to
' every mirror copy and reads back the copy with the oldest modification time. Both route file
' names through UserFile, and all disk and registry access goes through the shared helpers in
' IOHandlers, which also keeps binary values under HKLM\Software\ObleRix\Licencing.
Imports Microsoft.Win32
Imports System.IO
Imports System.Security.Cryptography

Class Database

    ''' <summary>
    ''' Joins a directory and file name and rejects the result unless its parent resolves to that
    ''' same directory, ignoring case, so a user name carrying a path separator or .. cannot place a
    ''' file elsewhere; e.g. user "a\b" gives parent dir\a, which differs from dir, and throws.
    ''' </summary>
    Private Shared Function UserFile(ByVal directoryName As String, ByVal fileName As String) As String
        Dim full As String = Path.Combine(directoryName, fileName)
        If Not String.Equals(Path.GetDirectoryName(Path.GetFullPath(full)), Path.GetFullPath(directoryName), StringComparison.OrdinalIgnoreCase) Then
            Throw New ArgumentException("Invalid user name.")
        End If
        Return full
    End Function

    Class ProvHandler
        ''' <summary>
        ''' Size in bytes at which GetNextFileName stops appending to the last file and moves on to
        ''' the next id.
        ''' </summary>
        Private Shared cutSize As Long = 100000

        Private Shared Function targetDirectory() As String
            Return Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData) + "\ObleRix\Licencing\Prov"
        End Function

        ''' <summary>
        ''' Counts files whose full path begins with the user name followed by a dot, so "bob"
        ''' matches bob.0.dbf but not bobby.0.dbf; any error, such as a missing directory, yields 0.
        ''' </summary>
        Public Shared Function CountFiles(ByVal user As String) As Integer
            Dim counter As Integer = 0
            Try
                For Each s As String In Directory.GetFiles(targetDirectory())
                    If s.StartsWith(Path.Combine(targetDirectory(), user + ".")) Then
                        counter += 1
                    End If
                Next
                Return counter
            Catch
                Return 0
            End Try
        End Function

        ''' <summary>
        ''' Sizes the result with CountFiles, then fills it using the same prefix test; unlike
        ''' CountFiles, a failure to list the directory propagates to the caller.
        ''' </summary>
        Public Shared Function GetFiles(ByRef user As String) As String()
            Dim ret(CountFiles(user) - 1) As String

            Dim counter As Integer = 0

            For Each s As String In Directory.GetFiles(targetDirectory())
                If s.StartsWith(Path.Combine(targetDirectory(), user + ".")) Then
                    ret(counter) = s
                    counter += 1
                End If
            Next

            Return ret
        End Function

        Public Shared Sub Install()
            IOHandlers.FileHandler.CreateDirectory(targetDirectory)
        End Sub

        Public Shared Function GetLastID(ByVal user As String) As Integer
            Dim last As Integer = 0

            For Each s As String In Directory.GetFiles(targetDirectory())
                If s.StartsWith(Path.Combine(targetDirectory(), user + ".")) Then
                    Try
                        ' Cuts out the text between "user." and ".dbf": the start skips the
                        ' directory, one separator, the name and its dot, and the 6 subtracted
                        ' from the length covers the separator, that dot and ".dbf". With a
                        ' 10-character directory and bob.12.dbf the path is 21 long, the start is
                        ' 15 and the length is 2, giving 12. Names whose middle is not an integer
                        ' throw and are skipped by the empty catch.
                        Dim curr As Integer = Integer.Parse(s.Substring(user.Length + 2 + targetDirectory.Length, s.Length - user.Length - targetDirectory.Length - 6))
                        If curr > last Then
                            last = curr
                        End If
                    Catch ex As Exception
                    End Try
                End If
            Next

            ' Returns 0 when no file name parses, so id 0 is the default file.
            Return last
        End Function

        Public Shared Function GetFileName(ByVal user As String, ByVal id As Integer)
            Return UserFile(targetDirectory(), user + "." + id.ToString + ".dbf")
        End Function

        Public Shared Function GetCurrentFileName(ByVal user As String) As String
            Return GetFileName(user, GetLastID(user))
        End Function

        Public Shared Function GetNextFileName(ByVal user As String) As String
            Dim candidate As Integer = GetLastID(user)
            Dim ret As String = GetFileName(user, candidate)
            ' Size reads FileInfo.Length, which throws for a missing file, so the last-id file
            ' (normally user.0.dbf made by Create) must already exist; e.g. if user.3.dbf holds
            ' 100000 bytes, the result is user.4.dbf.
            If IOHandlers.FileHandler.Size(ret) >= cutSize Then
                candidate += 1
                ret = GetFileName(user, candidate)
            End If
            ' A newly chosen id has no file yet; creating it empty lets the next GetLastID find
            ' it.
            If Not IOHandlers.FileHandler.Exists(ret) Then
                IOHandlers.FileHandler.Create(ret)
            End If
            Return ret
        End Function

        ''' <summary>
        ''' Appends the text as given, with no separator, to the file chosen by GetNextFileName.
        ''' </summary>
        Public Shared Sub Write(ByVal user As String, ByVal value As String)
            IOHandlers.FileHandler.Append(Database.ProvHandler.GetNextFileName(user), value)
        End Sub

        Public Shared Function Read(ByVal user As String) As String
            Dim ret As New String("")

            ' Concatenates every id from 0 up to the highest, so the log reads back in write
            ' order; a missing id, e.g. 2 when only 0, 1 and 3 exist, is replaced by the marker <M
            ' id="2"/> so the gap stays visible.
            For i As Integer = 0 To GetLastID(user)
                If IOHandlers.FileHandler.Exists(GetFileName(user, i)) Then
                    ret += IOHandlers.FileHandler.ReadString(GetFileName(user, i))
                Else
                    ret += "<M id=""" + i.ToString + """/>"
                End If
            Next

            Return ret
        End Function

        ''' <summary>
        ''' Creates or truncates file 0 for the user, giving GetNextFileName a file to measure.
        ''' </summary>
        Public Shared Sub Create(ByVal user As String)
            IOHandlers.FileHandler.Create(Database.ProvHandler.GetFileName(user, 0))
        End Sub

        Public Shared Sub Delete(ByVal user As String)
            ' Truncating file 0 first and then removing every other numbered file leaves the user
            ' with one empty log, the same state Create produces.
            Create(user)
            For Each ff As String In GetFiles(user)
                If ff <> GetFileName(user, 0) Then
                    IOHandlers.FileHandler.Delete(ff)
                End If
            Next
        End Sub

    End Class

    Class SafeHandler

        ''' <summary>
        ''' The two mirror locations for each user's .dbf record; their order matters because
        ''' GetOldest keeps the earlier entry when timestamps are equal.
        ''' </summary>
        Private Shared Function targetDirectories() As String()
            Dim ret(1) As String
            ret(0) = Environment.GetFolderPath(Environment.SpecialFolder.System) + "\ldfs"
            ret(1) = Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData) + "\ObleRix\Licencing"
            Return ret
        End Function

        Public Shared Sub Create(ByVal user As String)
            For Each td As String In targetDirectories()
                IOHandlers.FileHandler.Create(UserFile(td, user + ".dbf"))
            Next
        End Sub

        Public Shared Function FileList(ByVal user As String) As String()
            Dim ret(targetDirectories.Length - 1) As String

            For i As Integer = 0 To targetDirectories.Length - 1
                ret(i) = UserFile(targetDirectories(i), user + ".dbf")
            Next

            Return ret
        End Function

        ''' <summary>
        ''' Counts how many mirror copies exist, from 0 up to the number of directories.
        ''' </summary>
        Public Shared Function FileCount(ByVal user As String) As Integer
            Dim ret As Integer = 0

            For i As Integer = 0 To targetDirectories.Length - 1
                If IOHandlers.FileHandler.Exists(UserFile(targetDirectories(i), user + ".dbf")) Then
                    ret += 1
                End If
            Next

            Return ret
        End Function

        ''' <summary>
        ''' Returns the latest write time among the existing copies, or Date.MinValue when none
        ''' exists.
        ''' </summary>
        Public Shared Function CheckNewest(ByVal user As String) As Date
            Dim date0 As Date = Date.MinValue

            For Each td As String In targetDirectories()
                Dim file As String = UserFile(td, user + ".dbf")
                If Not IOHandlers.FileHandler.Exists(file) OrElse IOHandlers.FileHandler.ModifiedDate(file) <= date0 Then
                Else
                    date0 = IOHandlers.FileHandler.ModifiedDate(file)
                End If
            Next

            Return date0
        End Function

        ''' <summary>
        ''' Returns the path of the copy with the earliest write time. The comparison is strict, so
        ''' a later copy with the same time does not replace an earlier one. Returns Nothing when no
        ''' copy exists.
        ''' </summary>
        Public Shared Function GetOldest(ByVal user As String)
            Dim date0 As Date = Date.MaxValue
            Dim loc As String = Nothing

            For Each td As String In targetDirectories()
                Dim file As String = UserFile(td, user + ".dbf")
                If Not IOHandlers.FileHandler.Exists(file) OrElse IOHandlers.FileHandler.ModifiedDate(file) >= date0 Then
                Else
                    date0 = IOHandlers.FileHandler.ModifiedDate(file)
                    loc = file
                End If
            Next

            Return loc
        End Function

        ''' <summary>
        ''' Writes the full byte array to every mirror, replacing previous contents, so after a
        ''' successful call all copies are identical.
        ''' </summary>
        Public Shared Sub Write(ByVal user As String, ByVal value() As Byte)
            For Each td As String In targetDirectories()
                IOHandlers.FileHandler.Write(UserFile(td, user + ".dbf"), value)
            Next
        End Sub

        Public Shared Function Read(ByVal user As String) As Byte()
            ' Reads the oldest copy; when no copy exists, the path is Nothing and the read fails.
            Return IOHandlers.FileHandler.Read(GetOldest(user))
        End Function

        Public Shared Function Enumerate() As String()
            ' User names come from value names under the registry licensing key, not from the
            ' files.
            Return IOHandlers.RegistryHandler.Enumerate()
        End Function

    End Class

End Class


Class IOHandlers

    Class RegistryHandler

        ''' <summary>
        ''' Opening Software for writing and calling CreateSubKey creates ObleRix\Licencing when it
        ''' is missing, so this needs write access to HKLM; the value is stored as binary under the
        ''' given name.
        ''' </summary>
        Public Shared Sub Write(ByVal key As String, ByVal value As Byte())
            Try
                Dim ty As RegistryKey = Registry.LocalMachine.OpenSubKey("Software", True)
                ty = ty.CreateSubKey("ObleRix")
                ty = ty.CreateSubKey("Licencing")
                ty.SetValue(key, value, RegistryValueKind.Binary)
            Catch ex As Exception
                Throw ex
            End Try
        End Sub

        Public Shared Function Read(ByVal key As String) As Byte()
            Try
                Dim ty As RegistryKey = Registry.LocalMachine.OpenSubKey("Software", True)
                ty = ty.CreateSubKey("ObleRix")
                ty = ty.CreateSubKey("Licencing")
                ' A missing value raises an exception with the NonExistUser resource text; a value
                ' that exists but is not binary comes back as Nothing through TryCast.
                If (ty.GetValue(key) Is Nothing) Then
                    Throw New Exception(My.Resources.Resource.NonExistUser)
                End If
                Return TryCast(ty.GetValue(key, ""), Byte())
            Catch ex As Exception
                Throw ex
            End Try
        End Function

        Public Shared Function Enumerate() As String()
            Dim ty As RegistryKey = Registry.LocalMachine.OpenSubKey("Software", True)
            ty = ty.CreateSubKey("ObleRix")
            ty = ty.CreateSubKey("Licencing")
            ' Lists value names only, so the Prov subkey is not included.
            Return ty.GetValueNames()
        End Function

    End Class

    Class IDCollector

        Public Shared Function getID()
            ' OpenSubKey returns Nothing when this key is absent, and the next line then throws.
            Dim ClientHWID As RegistryKey = Registry.LocalMachine.OpenSubKey("SOFTWARE\Microsoft\MSLicensing\HardwareID")
            Dim temp As Object = CType(ClientHWID.GetValue("ClientHWID"), Byte())
            Return temp
        End Function

    End Class

    ''' <summary>
    ''' Mirrors RegistryHandler one level deeper, in a Prov subkey, and uses the NonExist message
    ''' for missing values.
    ''' </summary>
    Class RegistryProvideHandler

        Public Shared Sub Write(ByVal key As String, ByVal value As Byte())
            Try
                Dim ty As RegistryKey = Registry.LocalMachine.OpenSubKey("Software", True)
                ty = ty.CreateSubKey("ObleRix")
                ty = ty.CreateSubKey("Licencing")
                ty = ty.CreateSubKey("Prov")
                ty.SetValue(key, value, RegistryValueKind.Binary)
            Catch ex As Exception
                Throw ex
            End Try
        End Sub

        Public Shared Function Read(ByVal key As String) As Byte()
            Try
                Dim ty As RegistryKey = Registry.LocalMachine.OpenSubKey("Software", True)
                ty = ty.CreateSubKey("ObleRix")
                ty = ty.CreateSubKey("Licencing")
                ty = ty.CreateSubKey("Prov")
                If (ty.GetValue(key) Is Nothing) Then
                    Throw New Exception(My.Resources.Resource.NonExist)
                End If
                Return TryCast(ty.GetValue(key, ""), Byte())
            Catch ex As Exception
                Throw ex
            End Try
        End Function

    End Class

    Class FileHandler
        ''' <summary>
        ''' 160 bits shifted right by 3 gives 20 bytes, the length of a SHA-1 digest.
        ''' </summary>
        Public Shared HASH_LENGTH As Integer = 160 >> 3

        ''' <summary>
        ''' Creates every missing directory on the file's path, so callers can write into folders
        ''' that do not exist yet.
        ''' </summary>
        Private Shared Sub CreatePath(ByVal filePath As String)
            Directory.CreateDirectory(Path.GetDirectoryName(filePath))
        End Sub

        Public Shared Sub Create(ByVal file As String)
            CreatePath(file)
            ' Passing False truncates an existing file, so Create also empties it.
            Dim tmp As New StreamWriter(file, False)
            tmp.Close()
        End Sub

        Public Shared Function Exists(ByVal file As String)
            Return System.IO.File.Exists(file)
        End Function

        Public Shared Sub Write(ByVal file As String, ByVal value() As Byte)
            CreatePath(file)
            ' FileMode.Create overwrites any previous contents.
            Dim tmp As New FileStream(file, FileMode.Create)
            tmp.Write(value, 0, value.Length)
            tmp.Close()
        End Sub

        Public Shared Function Read(ByVal file As String) As Byte()
            Dim tmp As New FileStream(file, FileMode.Open)
            ' Sizes the buffer to the file length, so an empty file gives an empty array.
            Dim ret(tmp.Length - 1) As Byte
            tmp.Read(ret, 0, tmp.Length)
            tmp.Close()
            Return ret
        End Function

        Public Shared Function ReadString(ByVal file As String) As String
            Dim tmp As New FileStream(file, FileMode.Open)
            ' UTF-8 matches the default encoding of the StreamWriter used by Append.
            Dim tmp2 As New StreamReader(tmp, System.Text.Encoding.UTF8)
            Dim ret As String = tmp2.ReadToEnd()
            tmp2.Close()
            tmp.Close()
            Return ret
        End Function

        Public Shared Sub Append(ByVal file As String, ByVal value As String)
            CreatePath(file)
            ' Append mode creates the file when it is missing and adds to its end.
            Dim tmp As New FileStream(file, FileMode.Append)
            Dim tmp2 As New StreamWriter(tmp)
            tmp2.Write(value)
            ' Closing the writer flushes the text and closes the stream, so the close that follows
            ' has no further effect.
            tmp2.Close()
            tmp.Close()
        End Sub

        ''' <summary>
        ''' Returns the SHA-1 digest of the file's contents, or HASH_LENGTH zero bytes when the file
        ''' cannot be opened or read, so callers receive a 20-byte array either way.
        ''' </summary>
        Public Shared Function Hash(ByVal file As String) As Byte()
            Dim hasher As SHA1 = SHA1.Create()
            Try
                Dim ret As Byte()
                Dim tmp As New FileStream(file, FileMode.Open)
                ret = hasher.ComputeHash(tmp)
                tmp.Close()
                Return ret
            Catch ex As Exception
                Dim ret(HASH_LENGTH - 1) As Byte
                Return ret
            End Try
        End Function

        Public Shared Sub Delete(ByVal filename As String)
            System.IO.File.Delete(filename)
        End Sub

        Public Shared Function Size(ByVal file As String) As Long
            Dim tmp As New FileInfo(file)
            ' FileInfo.Length throws FileNotFoundException for a missing file.
            Return tmp.Length
        End Function

        Public Shared Function ModifiedDate(ByVal file As String) As DateTime
            ' Returns local time.
            Return System.IO.File.GetLastWriteTime(file)
        End Function

        Public Shared Sub CopyOver(ByVal copyFrom As String, ByVal copyTo As String)
            ' Copying a file onto itself is skipped; otherwise the target folder is created and
            ' any existing target is overwritten.
            If copyFrom = copyTo Then
                Return
            End If

            CreatePath(copyTo)
            System.IO.File.Copy(copyFrom, copyTo, True)
        End Sub

        Public Shared Sub CreateDirectory(ByVal dirName As String)
            Directory.CreateDirectory(dirName)
        End Sub

    End Class

End Class
