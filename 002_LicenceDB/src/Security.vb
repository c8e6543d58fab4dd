Imports System.Security.Cryptography
Imports System.Text
Imports LicenceDB.Licencing

''' <summary>
''' Shared helpers that keep each user's registry record, safe files and provision files consistent;
''' byte 0 of the registry record holds flags (1 safe write, 2 provision write, 4 breach, 8
''' provision breach, 16 provision delete) and bytes 1 to 20 hold the password hash.
''' </summary>
Friend Class Security


    ''' <summary>
    ''' Length in bytes of a SHA-1 digest, which both hash functions return.
    ''' </summary>
    Private Shared HASH_LENGTH As Integer = 20


    Public Shared Function KeyHash(ByVal input As String) As Byte()
        Dim HashF As SHA1 = SHA1.Create()
        Dim Encoder As New UTF8Encoding
        Return HashF.ComputeHash(Encoder.GetBytes(input))
    End Function

    ''' <summary>
    ''' Hashes the UTF-8 bytes twice with SHA-1, so the stored value is SHA1(SHA1(password)) and
    ''' differs from KeyHash of the same input.
    ''' </summary>
    Public Shared Function PassHash(ByVal input As String) As Byte()
        Dim HashF As SHA1 = SHA1.Create()
        Dim Encoder As New UTF8Encoding
        Return HashF.ComputeHash(HashF.ComputeHash(Encoder.GetBytes(input)))
    End Function

    ''' <summary>
    ''' A user with no readable registry record is created on the spot with the given password and
    ''' accepted; otherwise the password's double hash must match bytes 1 to 20 of the record.
    ''' </summary>
    Public Shared Function Authenticate(ByVal username As String, ByVal password As String) As Boolean
        Dim HashTruth As Byte() = New Byte(HASH_LENGTH - 1) {}
        Dim stored As Byte() = Nothing
        Try
            stored = IOHandlers.RegistryHandler.Read(username)
        Catch ex As Exception
            stored = Nothing
        End Try
        If stored Is Nothing Then
            ' HadUser decides whether the new record starts with both breach flags set, since
            ' leftover files or registry entries mean the user existed before.
            CreateUser(username, password, HadUser(username))
            Return True
        End If
        ' A record under 21 bytes cannot hold the flag byte plus a full hash, so it is rejected
        ' rather than read past its end.
        If stored.Length < HASH_LENGTH + 1 Then : Return False : End If
        Buffer.BlockCopy(stored, 1, HashTruth, 0, HASH_LENGTH)
        Return HashTruth.SequenceEqual(PassHash(password))
    End Function

    ''' <summary>
    ''' Returns True as soon as any trace of the user exists: safe files, provision files, or a
    ''' registry entry whose Read does not throw.
    ''' </summary>
    Public Shared Function HadUser(ByVal user As String)
        If Database.SafeHandler.FileCount(user) > 0 Then : Return True : End If
        If Database.ProvHandler.CountFiles(user) > 0 Then : Return True : End If
        Try
            IOHandlers.RegistryHandler.Read(user)
            Return True
        Catch ex As Exception

        End Try
        Try
            IOHandlers.RegistryProvideHandler.Read(user)
            Return True
        Catch ex As Exception

        End Try
        Return False
    End Function

    ''' <summary>
    ''' Order matters: the registry record must exist before the flag helpers run, and the one-byte
    ''' provide record must exist before RehashLast reads it.
    ''' </summary>
    Public Shared Sub CreateUser(ByVal user As String, ByVal password As String, ByVal breach As Boolean)
        ' New Byte(HASH_LENGTH) has 21 elements: one flag byte followed by the 20-byte hash.
        Dim registryData As Byte() = New Byte(HASH_LENGTH) {}
        If breach Then
            ' 12 is 4 Or 8, setting both the breach and provision breach flags.
            registryData(0) = 12
        Else
            registryData(0) = 0
        End If


        Buffer.BlockCopy(PassHash(password), 0, registryData, 1, HASH_LENGTH)

        IOHandlers.RegistryHandler.Write(user, registryData)

        Dim reg2 As Byte() = New Byte(0) {}

        IOHandlers.RegistryProvideHandler.Write(user, reg2)

        Database.SafeHandler.Create(user)
        Database.ProvHandler.Create(user)
        RehashLast(user)

    End Sub

    Public Shared Function Enumerate() As String()
        Return Database.SafeHandler.Enumerate()
    End Function

    ''' <summary>
    ''' Verifies that the provide record holds exactly one stored hash per provision file, in file
    ''' order, and that each matches the file's current hash.
    ''' </summary>
    Public Shared Function CheckProv(ByVal username As String) As Boolean
        ' An interrupted delete is finished first, and the list is then treated as valid.
        If CheckProvDelete(username) Then : RecoverDeleteProv(username) : Return True : End If

        Dim listData As Byte() = IOHandlers.RegistryProvideHandler.Read(username)

        ' The / operator divides as floating point, so a record whose length is not a whole
        ' multiple of the hash length never equals the file count and counts as a breach; three
        ' files need exactly 3 × HASH_LENGTH bytes.
        If Database.ProvHandler.CountFiles(username) <> listData.Length / IOHandlers.FileHandler.HASH_LENGTH Then : SetProvBreach(username, True) : Return False : End If


        Dim Testarray As Byte() = New Byte(IOHandlers.FileHandler.HASH_LENGTH - 1) {}
        Dim fileCount As Integer = Database.ProvHandler.CountFiles(username)
        For i As Integer = 0 To fileCount - 1
            Buffer.BlockCopy(listData, IOHandlers.FileHandler.HASH_LENGTH * i, Testarray, 0, IOHandlers.FileHandler.HASH_LENGTH)
            If Not Testarray.SequenceEqual(IOHandlers.FileHandler.Hash(Database.ProvHandler.GetFileName(username, i))) Then
                ' Only the last file may differ, and only while the provision write flag is set:
                ' that is a write stopped before its hash was stored, so the hash is recomputed
                ' and the flag cleared.
                If i = fileCount - 1 And CheckProvWrite(username) Then
                    RehashLast(username)
                    EndWriteProv(username)
                Else
                    SetProvBreach(username, True)
                    Return False

                End If
            End If
        Next


        Return True
    End Function

    ''' <summary>
    ''' Every safe file must hash the same as the oldest one, which serves as the reference copy.
    ''' </summary>
    Public Shared Function CheckSafe(ByVal user As String) As Boolean
        ' A newest timestamp later than the current time is treated as a breach.
        If Database.SafeHandler.CheckNewest(user).ToUniversalTime > Date.UtcNow Then
            SetBreach(user, True)
            Return False
        End If
        ' With no files left, a fresh set is created but the loss still counts as a breach.
        If Database.SafeHandler.GetOldest(user) Is Nothing Then : Database.SafeHandler.Create(user) : SetBreach(user, True) : Return False : End If
        Dim master As Byte() = IOHandlers.FileHandler.Hash(Database.SafeHandler.GetOldest(user))
        For Each fileName As String In Database.SafeHandler.FileList(user)
            If Not IOHandlers.FileHandler.Exists(fileName) OrElse Not IOHandlers.FileHandler.Hash(fileName).SequenceEqual(master) Then
                ' Any mismatch restores all copies from the oldest; it counts as no breach only if
                ' the safe write flag shows a write was under way.
                If CheckSafeWrite(user) Then
                    RecoverSafe(user)
                    Return True
                Else
                    RecoverSafe(user)
                    SetBreach(user, True)
                    Return False
                End If
            End If
        Next
        Return True
    End Function

    ''' <summary>
    ''' The write flag brackets the copying so that an interruption here is seen by the next
    ''' CheckSafe as an unfinished write rather than a breach.
    ''' </summary>
    Public Shared Sub RecoverSafe(ByVal user As String)
        Dim master As String = Database.SafeHandler.GetOldest(user)
        BeginWriteSafe(user)

        For Each fileName As String In Database.SafeHandler.FileList(user)
            IOHandlers.FileHandler.CopyOver(master, fileName)
        Next
        EndWriteSafe(user)
    End Sub

    ''' <summary>
    ''' Resizes the provide record to one hash slot per provision ID up to the last and stores the
    ''' current file's hash in the last slot.
    ''' </summary>
    Public Shared Sub RehashLast(ByVal user As String)

        Dim rawData As Byte() = IOHandlers.RegistryProvideHandler.Read(user)

        ' VB array bounds are inclusive, so this upper bound gives (lastID + 1) × HASH_LENGTH
        ' bytes; with lastID 2 the array has three slots and the hash goes at offset 2 ×
        ' HASH_LENGTH.
        Dim length As Integer = ((Database.ProvHandler.GetLastID(user) + 1) * IOHandlers.FileHandler.HASH_LENGTH) - 1
        Dim rawData2 As Byte() = New Byte(length) {}
        ' Old hashes are kept only when the old record fits; a longer old record is not copied at
        ' all, leaving the earlier slots zero.
        If rawData.Length <= rawData2.Length Then : Buffer.BlockCopy(rawData, 0, rawData2, 0, rawData.Length) : End If

        Buffer.BlockCopy(IOHandlers.FileHandler.Hash(Database.ProvHandler.GetCurrentFileName(user)), 0, rawData2, Database.ProvHandler.GetLastID(user) * IOHandlers.FileHandler.HASH_LENGTH, IOHandlers.FileHandler.HASH_LENGTH)

        IOHandlers.RegistryProvideHandler.Write(user, rawData2)
    End Sub

    Public Shared Sub ClearProv(ByVal user As String)
        IOHandlers.RegistryProvideHandler.Write(user, Nothing)
    End Sub

    ''' <summary>
    ''' Repeats the delete whose flag was left set, stores the hash of the new last file and clears
    ''' the delete flag.
    ''' </summary>
    Public Shared Sub RecoverDeleteProv(ByVal user As String)
        Database.ProvHandler.Delete(user)
        RehashLast(user)
        EndDeleteProv(user)
    End Sub

    ''' <summary>
    ''' Encrypts the UTF-8 text with AES-128 in CFB mode; the IV comes from the first 16 bytes of
    ''' IDCollector.getID() and the key from the first 16 bytes of password, so both need at least
    ''' 16 bytes and Decode needs the same two inputs.
    ''' </summary>
    Public Shared Function Encode(ByVal input As String, ByVal password As Byte()) As Byte()
        Dim Encoder As New UTF8Encoding

        Dim cipher As Aes = Aes.Create
        cipher.Mode = CipherMode.CFB
        cipher.KeySize = 128
        cipher.BlockSize = 128

        Dim IV As Byte() = New Byte(15) {}
        Array.Copy(IOHandlers.IDCollector.getID(), IV, 16)
        cipher.IV = IV
        ' The same buffer is reused: once assigned as the IV it is overwritten with the key bytes.
        Array.Copy(password, IV, 16)
        cipher.Key = IV
        Dim encryptor As ICryptoTransform = cipher.CreateEncryptor()

        Dim msDecrypt As System.IO.MemoryStream = New System.IO.MemoryStream()
        Dim csDecrypt As CryptoStream = New CryptoStream(msDecrypt, encryptor, CryptoStreamMode.Write)

        csDecrypt.Write(Encoder.GetBytes(input), 0, Encoder.GetBytes(input).Length)
        ' FlushFinalBlock pushes out the last block; without it the returned bytes would be
        ' incomplete.
        csDecrypt.FlushFinalBlock()

        Return msDecrypt.ToArray()

    End Function

    ''' <summary>
    ''' Mirrors Encode's key and IV setup; any failure, such as a wrong password, surfaces as an
    ''' exception carrying the Decode resource message.
    ''' </summary>
    Public Shared Function Decode(ByVal input As Byte(), ByVal password As Byte()) As String
        ' A new user's record file is empty: there is nothing to decrypt (no padding block).
        If input.Length = 0 Then Return ""
        Try
            Dim Encoder As New UTF8Encoding

            Dim cipher As Aes = Aes.Create
            cipher.Mode = CipherMode.CFB
            cipher.BlockSize = 128
            cipher.KeySize = 128
            Dim IV As Byte() = New Byte(15) {}
            Array.Copy(IOHandlers.IDCollector.getID(), IV, 16)
            cipher.IV = IV
            Array.Copy(password, IV, 16)
            cipher.Key = IV
            Dim decryptor As ICryptoTransform = cipher.CreateDecryptor()
            Dim msEncrypt As System.IO.MemoryStream = New System.IO.MemoryStream()
            Dim csEncrypt As CryptoStream = New CryptoStream(msEncrypt, decryptor, CryptoStreamMode.Write)
            csEncrypt.Write(input, 0, input.Length)
            csEncrypt.FlushFinalBlock()
            Return Encoder.GetString(msEncrypt.ToArray())
        Catch ex As Exception
            Throw New Exception(My.Resources.Resource.Decode)
        End Try

    End Function

    ''' <summary>
    ''' The flag readers test a single bit of byte 0 of the registry record.
    ''' </summary>
    Public Shared Function CheckSafeWrite(ByVal user As String)
        Dim registryData As Byte() = IOHandlers.RegistryHandler.Read(user)
        Return (registryData(0) And 1) = 1
    End Function

    Public Shared Function CheckProvWrite(ByVal user As String)
        Dim registryData As Byte() = IOHandlers.RegistryHandler.Read(user)
        Return (registryData(0) And 2) = 2
    End Function

    Public Shared Function CheckProvDelete(ByVal user As String)
        Dim registryData As Byte() = IOHandlers.RegistryHandler.Read(user)
        Return (registryData(0) And 16) = 16
    End Function

    ''' <summary>
    ''' Read-modify-write of byte 0: Or 4 sets the breach bit and And 251 (every bit but 4) clears
    ''' it, leaving the other flags untouched.
    ''' </summary>
    Public Shared Sub SetBreach(ByVal user As String, ByVal hasBreached As Boolean)
        If hasBreached Then
            Dim registryData As Byte() = IOHandlers.RegistryHandler.Read(user)
            registryData(0) = registryData(0) Or 4
            IOHandlers.RegistryHandler.Write(user, registryData)
        Else
            Dim registryData As Byte() = IOHandlers.RegistryHandler.Read(user)
            registryData(0) = registryData(0) And 251
            IOHandlers.RegistryHandler.Write(user, registryData)
        End If
    End Sub

    Public Shared Function GetBreach(ByVal user As String)
        Dim registryData As Byte() = IOHandlers.RegistryHandler.Read(user)
        Return (registryData(0) And 4) = 4
    End Function

    ''' <summary>
    ''' Same pattern for bit 8; 247 clears only that bit.
    ''' </summary>
    Public Shared Sub SetProvBreach(ByVal user As String, ByVal hasBreached As Boolean)
        If hasBreached Then
            Dim registryData As Byte() = IOHandlers.RegistryHandler.Read(user)
            registryData(0) = registryData(0) Or 8
            IOHandlers.RegistryHandler.Write(user, registryData)
        Else
            Dim registryData As Byte() = IOHandlers.RegistryHandler.Read(user)
            registryData(0) = registryData(0) And 247
            IOHandlers.RegistryHandler.Write(user, registryData)
        End If

    End Sub

    Public Shared Function GetProvBreach(ByVal user As String)
        Dim registryData As Byte() = IOHandlers.RegistryHandler.Read(user)
        Return (registryData(0) And 8) = 8
    End Function


    ''' <summary>
    ''' Begin sets bit 1, 2 or 16 before the work and End clears it with 254, 253 or 239; a bit
    ''' still set at check time marks an interrupted operation.
    ''' </summary>
    Public Shared Sub BeginWriteSafe(ByVal user As String)
        Dim registryData As Byte() = IOHandlers.RegistryHandler.Read(user)
        registryData(0) = registryData(0) Or 1
        IOHandlers.RegistryHandler.Write(user, registryData)
    End Sub

    Public Shared Sub EndWriteSafe(ByVal user As String)
        Dim registryData As Byte() = IOHandlers.RegistryHandler.Read(user)
        registryData(0) = registryData(0) And 254
        IOHandlers.RegistryHandler.Write(user, registryData)
    End Sub

    Public Shared Sub BeginWriteProv(ByVal user As String)
        Dim registryData As Byte() = IOHandlers.RegistryHandler.Read(user)
        registryData(0) = registryData(0) Or 2
        IOHandlers.RegistryHandler.Write(user, registryData)
    End Sub

    Public Shared Sub EndWriteProv(ByVal user As String)
        Dim registryData As Byte() = IOHandlers.RegistryHandler.Read(user)
        registryData(0) = registryData(0) And 253
        IOHandlers.RegistryHandler.Write(user, registryData)
    End Sub

    Public Shared Sub BeginDeleteProv(ByVal user As String)
        Dim registryData As Byte() = IOHandlers.RegistryHandler.Read(user)
        registryData(0) = registryData(0) Or 16
        IOHandlers.RegistryHandler.Write(user, registryData)
    End Sub

    Public Shared Sub EndDeleteProv(ByVal user As String)
        Dim registryData As Byte() = IOHandlers.RegistryHandler.Read(user)
        registryData(0) = registryData(0) And 239
        IOHandlers.RegistryHandler.Write(user, registryData)
    End Sub
End Class
