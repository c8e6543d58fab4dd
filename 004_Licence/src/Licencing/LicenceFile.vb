' Decides whether a licensed application may run by keeping licence records per application,
' version and user or machine id, stored in a database and checked against a licence server.
' LicenceFile.Current is the only way in: its indexer returns a cached Record or loads one from
' the database, falling back to a new demo or expired demo, and each change made through
' UpdateRecord is written back as XML. The nested Record holds the licence state and its counters.
' It talks either to the main server through a SOAP client or to an intermediate server over TCP,
' and it accepts a signed XML response only after checking it against a stored RSA public key.
' CheckLicence fixes the order of the validity, server and provision checks, and GetDescription
' turns the resulting state into a message for the user.
Imports System.Xml
Imports Licence.ServiceReference1
Imports System.IO
Imports System.Text
Imports System.ServiceModel
Imports System.Net.Sockets
Imports System.Net
Imports System.Security.Cryptography.Xml
Imports System.Security.Cryptography
Imports System.Windows.Forms
Imports Microsoft.Win32
Imports LicenceDB.Licencing


Namespace Licencing
    ''' <summary>
    ''' A single instance created lazily: the private constructor leaves Current as the only way to
    ''' get one, so every caller shares the same Records cache and the same m_GlobalLastAcceess day.
    ''' </summary>
    Friend NotInheritable Class LicenceFile

        Public Shared ReadOnly Property Current As LicenceFile
            Get
                ' The instance is created on first read, and the DatabaseManager is created then
                ' too, because both are made in the constructor.
                If instance Is Nothing Then instance = New LicenceFile()
                Return instance
            End Get
        End Property

        Private Sub New()
            Records = New Dictionary(Of String, Dictionary(Of String, Dictionary(Of String, Record)))
            ' database is a Shared field, so a manager that is already assigned is kept instead of
            ' being replaced.
            If database Is Nothing Then database = New DatabaseManager
        End Sub

        ''' <summary>
        ''' The empty Case branches fall through to Return True, so Demo, Granted, NeedProvision and
        ''' WaitResponse count as valid; every other state, including DemoExpired, Expired,
        ''' WaitResponseExpired and Unknown, returns False.
        ''' </summary>
        Public Shared Function IsValidLicence(lic As LicenceState) As Boolean
            Select Case lic
                Case LicenceState.Demo
                Case LicenceState.Granted
                Case LicenceState.NeedProvision
                Case LicenceState.WaitResponse
                Case Else
                    Return False
            End Select
            Return True
        End Function

        ''' <summary>
        ''' A three-level map from Application to Version to the id returned by GetId (user or
        ''' machine), ending in the Record; the indexer and UpdateRecord both build missing levels
        ''' on demand.
        ''' </summary>
        Private Records As Dictionary(Of String, Dictionary(Of String, Dictionary(Of String, LicenceFile.Record)))

        ''' <summary>
        ''' Set to the day the singleton was created and only assigned here. CheckLicence compares
        ''' each record's LastAccess against it to pick the full check, CheckProvision takes the
        ''' earlier of the two as its reference day, and Record.Save raises LastAccess up to it.
        ''' </summary>
        Private m_GlobalLastAcceess As Date = Date.Today

        ''' <summary>
        ''' Stores the record under its own Application, Version and ID, replacing any record
        ''' already under that key, and then persists it. Save throws DatabaseConnectionException
        ''' when database authentication fails, so that exception reaches every caller of this
        ''' method.
        ''' </summary>
        Private Sub UpdateRecord(r As LicenceFile.Record)
            ' LastAccess only moves forward: a record last seen on an earlier day gets today, and
            ' a later date is left as it is.
            If r.LastAccess < Date.Today Then r.m_LastAccess = Date.Today

            If Not Records.ContainsKey(r.Application) Then Records.Add(r.Application, New Dictionary(Of String, Dictionary(Of String, Record)))
            If Not Records(r.Application).ContainsKey(r.Version) Then Records(r.Application).Add(r.Version, New Dictionary(Of String, Record))
            If Not Records(r.Application)(r.Version).ContainsKey(r.ID) Then
                Records(r.Application)(r.Version).Add(r.ID, r)
            Else
                Records(r.Application)(r.Version)(r.ID) = r
            End If

            Save(r)
        End Sub

        ''' <summary>
        ''' The cache key is the record's application, version and the id derived from lic.Level. A
        ''' cache hit returns the same Record object to every caller. A miss loads the record and
        ''' saves it at once, so a demo record created on first use is written to the database
        ''' straight away.
        ''' </summary>
        Default Public ReadOnly Property LicenceRecord(ByVal lic As Licenceable) As Record
            Get
                Dim id As String = GetId(lic.Level)

                If Records.ContainsKey(lic.Application) Then
                    If Records(lic.Application).ContainsKey(lic.Version) Then
                        If Records(lic.Application)(lic.Version).ContainsKey(id) Then
                            Return Records(lic.Application)(lic.Version)(id)
                        End If
                    End If
                End If

                ' Load always returns a Record: if authentication fails, a breach is flagged or
                ' the stored data can't be parsed, it returns an expired demo instead of Nothing.
                Dim toAdd As LicenceFile.Record = Load(lic)


                If Not Records.ContainsKey(lic.Application) Then Records.Add(lic.Application, New Dictionary(Of String, Dictionary(Of String, Record)))
                If Not Records(lic.Application).ContainsKey(lic.Version) Then Records(lic.Application).Add(lic.Version, New Dictionary(Of String, Record))
                If Not Records(lic.Application)(lic.Version).ContainsKey(id) Then
                    Records(lic.Application)(lic.Version).Add(id, toAdd)
                Else
                    Records(lic.Application)(lic.Version)(id) = toAdd
                End If

                ' Saving here also raises LastAccess to m_GlobalLastAcceess (see Record.Save), and
                ' it throws if the database refuses the credentials.
                Save(toAdd)

                Return toAdd
            End Get
        End Property

        ''' <summary>
        ''' Runs the full path when force is set, when the record's LastAccess differs from
        ''' m_GlobalLastAcceess, or when the state is DemoExpired, WaitResponseExpired,
        ''' NeedProvision or Expired. That path checks validity locally, then asks the server, then
        ''' re-evaluates provision. Otherwise only the local provision and validity checks run, with
        ''' no network call. Both paths persist through UpdateRecord. The Boolean result is
        ''' IsValidLicence of the state left at the end.
        ''' </summary>
        Public Function CheckLicence(r As LicenceFile.Record, Optional force As Boolean = False, Optional mustConnect As Boolean = False) As Boolean
            ' For example, a Granted record whose LastAccess equals m_GlobalLastAcceess and with
            ' force False takes the local branch, while the same record in the Expired state
            ' always goes to the server.
            If force Or r.LastAccess <> m_GlobalLastAcceess OrElse r.State = LicenceState.DemoExpired OrElse r.State = LicenceState.WaitResponseExpired OrElse r.State = LicenceState.NeedProvision OrElse r.State = LicenceState.Expired Then
                r.CheckValidity()
                ' mustConnect becomes Record.Check's force flag, so server and database errors are
                ' rethrown only when it is True; otherwise they are swallowed after a local
                ' validity check.
                r.Check(mustConnect)
                r.CheckProvision()
                UpdateRecord(r)
            Else
                r.CheckProvision()
                r.CheckValidity()
                UpdateRecord(r)
            End If
            Return IsValidLicence(r.State)
        End Function

        ''' <summary>
        ''' Runs CheckValidity before CheckLicence, so a database authentication failure surfaces as
        ''' DatabaseConnectionException; a licence that is not valid afterwards raises a plain
        ''' Exception.
        ''' </summary>
        Public Sub Check(r As LicenceFile.Record, Optional force As Boolean = False)
            r.CheckValidity()
            If CheckLicence(r, force) = False Then Throw New Exception
        End Sub

        ''' <summary>
        ''' Passes Record.RemainingRuns through, where -1 means no run limit.
        ''' </summary>
        Public Function RemainingRuns(r As LicenceFile.Record) As Long
            Return r.RemainingRuns
        End Function

        ''' <summary>
        ''' Each message is a localized prefix followed by the relevant date as long date plus short
        ''' time. Expiration is used for the demo, waiting and expired states, and Provision is used
        ''' for NeedProvision.
        ''' </summary>
        Public Function GetDescription(r As LicenceFile.Record) As String
            Select Case r.State
                Case LicenceState.Demo
                    Return My.Resources.Resource.DemoExpireAt & r.Expiration.ToLongDateString() & " " & r.Expiration.ToShortTimeString()
                Case LicenceState.DemoExpired
                    Return My.Resources.Resource.DemoExpired & r.Expiration.ToLongDateString() & " " & r.Expiration.ToShortTimeString()
                Case LicenceState.WaitResponse
                    Return My.Resources.Resource.WaitExpire & r.Expiration.ToLongDateString() & " " & r.Expiration.ToShortTimeString()
                Case LicenceState.WaitResponseExpired
                    Return My.Resources.Resource.WaitExpired & r.Expiration.ToLongDateString() & " " & r.Expiration.ToShortTimeString()
                Case LicenceState.NeedProvision
                    Return My.Resources.Resource.WaitSince & r.Provision.ToLongDateString() & " " & r.Provision.ToShortTimeString()
                Case LicenceState.Expired
                    ' Date.MaxValue as expiration means no end date was set, so only the plain
                    ' Expired text is shown.
                    If r.Expiration = Date.MaxValue Then
                        Return My.Resources.Resource.Expired
                    Else
                        Return My.Resources.Resource.ExpiredAt & r.Expiration.ToLongDateString() & " " & r.Expiration.ToShortTimeString()
                    End If
                Case LicenceState.Granted
                    Dim mess As String
                    ' Granted combines the two limits. For example, with an end date set and
                    ' RemainingRuns 5, WillExpireRun is formatted with 5 as {0} and the date text
                    ' as {1}; with neither limit the message is Unlimited.
                    If r.Expiration < Date.MaxValue Then
                        If r.RemainingRuns > -1 Then
                            mess = String.Format(My.Resources.Resource.WillExpireRun, r.RemainingRuns, r.Expiration.ToLongDateString() & " " & r.Expiration.ToShortTimeString())
                        Else
                            mess = My.Resources.Resource.WillExpire & r.Expiration.ToLongDateString() & " " & r.Expiration.ToShortTimeString()
                        End If
                    Else
                        If r.RemainingRuns > -1 Then
                            mess = String.Format(My.Resources.Resource.CanRun, r.RemainingRuns)
                        Else
                            mess = My.Resources.Resource.Unlimited
                        End If
                    End If

                    ' A provision date below Date.MaxValue means the server asked for the next
                    ' provision by then, so it is appended to whichever Granted message was built.
                    If r.Provision < Date.MaxValue Then mess = mess & My.Resources.Resource.NextProv & r.Provision.ToLongDateString() & " " & r.Provision.ToShortTimeString()
                    Return mess
                Case Else
                    Return My.Resources.Resource.Unknown
            End Select
        End Function

        ''' <summary>
        ''' Record.Register stores the details and may already contact the server. UpdateRecord then
        ''' persists them, and the forced CheckLicence refreshes the state from the server and saves
        ''' again.
        ''' </summary>
        Public Sub Register(r As LicenceFile.Record,
                            name As String,
                            company As String,
                            address As String,
                            email As String,
                            phone As String)
            r.Register(name, company, address, email, phone)
            UpdateRecord(r)
            CheckLicence(r, True)
        End Sub

        Public Function GetRegistrationKey(r As LicenceFile.Record) As String
            Return r.GetRegistrationKey()
        End Function

        Public Function GetProvision(r As LicenceFile.Record) As String
            Return r.GetProvision()
        End Function

        ''' <summary>
        ''' Treats key as a signed response from the main server and returns a localized message
        ''' rather than a Boolean; any exception, including one from the forced check, yields
        ''' CantApply.
        ''' </summary>
        Public Function ApplyKey(r As LicenceFile.Record, key As String) As String
            Try
                ' Record.ApplyKey returns False for ERROR_ strings and for responses whose
                ' signature does not verify, and this throw sends those cases to the Catch as
                ' well.
                If Not r.ApplyKey(key) Then Throw New Exception
                CheckLicence(r, True)
                Return My.Resources.Resource.Applied
            Catch ex As Exception
                Return My.Resources.Resource.CantApply
            End Try
        End Function

        ''' <summary>
        ''' Only changes the counter and may expire the record through CheckValidity; nothing here
        ''' calls UpdateRecord, so the new count reaches the database on a later UpdateRecord.
        ''' </summary>
        Friend Sub AddRun(r As LicenceFile.Record, Optional quantity As Long = 1)
            r.IncrementRun(quantity)
        End Sub

        'On liste tous les Licenceable trouvés dans une dll, on ne les stocke qu'une fois 
        'On a en BDD que les licences prises
        'Si aucune n'existe, on va en chercher une, on renvoit une licence "à revalider"
        Friend Shared database As DatabaseManager = Nothing

        ''' <summary>
        ''' The database name joins Application and Version, with an ISERV_ prefix for intermediate
        ''' licences; for example, Application "App" and Version "2" give "App2" or "ISERV_App2".
        ''' Only an empty stored payload produces a fresh valid demo. Authentication failure, a
        ''' breach flag, parse errors or a payload without a record element all produce an expired
        ''' demo.
        ''' </summary>
        Private Function Load(lic As Licenceable) As Record
            Dim db As String = ""
            If lic.Intermediate Then
                db = "ISERV_" + lic.Application + lic.Version
            Else
                db = lic.Application + lic.Version
            End If
            If database.Authenticate(db, lic.Password) Then
                'Check database breach
                If database.CheckBreach() Then Return New Record(lic, False)

                Try
                    Dim enc = New UTF8Encoding
                    Dim reader As System.Xml.XmlTextReader
                    ' LoadSafe returns text, which is encoded back to UTF-8 bytes so that
                    ' XmlTextReader can read it from a stream.
                    Dim strmLect As New MemoryStream(enc.GetBytes(database.LoadSafe()))
                    ' This empty-payload branch is the first-run case for an application and
                    ' version that have no stored licence yet.
                    If strmLect.Length = 0 Then Return New Record(lic, True)
                    strmLect.Position = 0
                    reader = New System.Xml.XmlTextReader(strmLect)
                    ' With XmlResolver set to Nothing, no external DTDs or entities are fetched
                    ' while the stored text is parsed.
                    reader.XmlResolver = Nothing
                    reader.Read()
                    ' Read moves onto the first node and ReadStartElement consumes the Licence
                    ' root that Save writes, which leaves the reader on the record's first child
                    ' for Record.Load.
                    reader.ReadStartElement("Licence")
                    If reader.IsStartElement Then
                        ' This constructor only sets the server type and password; Record.Load
                        ' overwrites the rest in the order Save wrote it.
                        Dim r = New Record(lic)
                        r.Load(reader)

                        Return r
                    Else
                        Return New Record(lic, False)
                    End If
                Catch ex As Exception
                    Return New Record(lic, False)
                End Try
            Else
                Return New Record(lic, False)
            End If
        End Function

        ''' <summary>
        ''' Wraps the record's fields in a Licence root, writes them to a UTF-8 memory buffer and
        ''' hands the text to SaveSafe under the same database name rule as Load. If authentication
        ''' fails it throws DatabaseConnectionException, and the record stays only in memory.
        ''' </summary>
        Private Sub Save(rec As Record)
            Dim strm As New MemoryStream
            strm.Position = 0
            Dim w = New XmlTextWriter(strm, System.Text.Encoding.UTF8)
            Dim enc = New UTF8Encoding

            w.WriteStartElement("Licence")

            rec.Save(w)

            w.WriteEndElement()
            w.Flush()

            'On connait la BDD pour sauvegarder la licence
            Dim db As String = ""
            If rec.Intermediate Then
                db = "ISERV_" + rec.Application + rec.Version
            Else
                db = rec.Application + rec.Version
            End If
            If database.Authenticate(db, rec.m_Password) Then
                ' The buffer is decoded back into a string because SaveSafe takes text;
                ' strm.Length limits decoding to the bytes actually written.
                database.SaveSafe(New String(enc.GetChars(strm.ToArray, 0, CInt(strm.Length))))
            Else
                Throw New DatabaseConnectionException(db)
            End If
        End Sub

        ''' <summary>
        ''' XML Encryption with a caller-supplied symmetric key: the first element with the given
        ''' tag name is encrypted whole and replaced in place by an EncryptedData element. The
        ''' algorithm URI is chosen from the key's type, and for Rijndael from its key size of 128,
        ''' 192 or 256 bits; any other algorithm throws CryptographicException.
        ''' </summary>
        Public Sub Encrypt(ByVal Doc As XmlDocument, ByVal ElementName As String, ByVal Key As SymmetricAlgorithm)

            'Check the arguments. 
            If Doc Is Nothing Then Throw New ArgumentNullException("Doc")
            If ElementName Is Nothing Then Throw New ArgumentNullException("ElementToEncrypt")
            If Key Is Nothing Then Throw New ArgumentNullException("Alg")

            Dim elementToEncrypt As XmlElement
            ' Only the first matching element is encrypted; when nothing matches, the XmlNodeList
            ' indexer yields Nothing and the check below throws.
            elementToEncrypt = TryCast(Doc.GetElementsByTagName(ElementName)(0), XmlElement)

            If elementToEncrypt Is Nothing Then
                Throw New XmlException("The specified element was not found")
            End If

            'Create a new EncryptedXml object. 
            Dim exml As New EncryptedXml()

            'Encrypt the element using the symmetric key. 
            Dim encryptedElement As Byte() = exml.EncryptData(elementToEncrypt, Key, False)

            'Construct an EncryptedData object and populate 
            'it with the desired encryption information. 
            Dim edElement As New EncryptedData()
            ' The element type URI matches EncryptData being called with content False, which
            ' encrypts the element together with its own tags rather than just its content.
            edElement.Type = EncryptedXml.XmlEncElementUrl

            'Create an EncryptionMethod element so that the 
            'receiver knows which algorithm to use for decryption. 
            Dim method As String = Nothing

            If TypeOf Key Is TripleDES Then
                method = EncryptedXml.XmlEncTripleDESUrl
            ElseIf TypeOf Key Is DES Then
                method = EncryptedXml.XmlEncDESUrl
            ElseIf TypeOf Key Is Rijndael Then
                Select Case Key.KeySize
                    Case 128
                        method = EncryptedXml.XmlEncAES128Url
                    Case 192
                        method = EncryptedXml.XmlEncAES192Url
                    Case 256
                        method = EncryptedXml.XmlEncAES256Url
                End Select
            Else
                Throw New CryptographicException("The specified algorithm is not supported for XML Encryption.")
            End If

            edElement.EncryptionMethod = New EncryptionMethod(method)
            'Add the encrypted element data to the  
            'EncryptedData object. 
            edElement.CipherData.CipherValue = encryptedElement

            'Replace the element from the original XmlDocument
            'object with the EncryptedData element.
            EncryptedXml.ReplaceElement(elementToEncrypt, edElement, False)

        End Sub 'Encrypt


        ''' <summary>
        ''' Reverses Encrypt: the first EncryptedData element is decrypted with the supplied key,
        ''' which must be the one used to encrypt it, and ReplaceData puts the plaintext element
        ''' back in its place.
        ''' </summary>
        Public Sub Decrypt(ByVal Doc As XmlDocument, ByVal Alg As SymmetricAlgorithm)

            'Check the arguments. 
            If Doc Is Nothing Then Throw New ArgumentNullException("Doc")
            If Alg Is Nothing Then Throw New ArgumentNullException("Alg")

            'Find the EncryptedData element in the XmlDocument.
            Dim encryptedElement As XmlElement = TryCast(Doc.GetElementsByTagName("EncryptedData")(0), XmlElement)

            'If the EncryptedData element was not found, throw an exception.
            If encryptedElement Is Nothing Then
                Throw New XmlException("The EncryptedData element was not found.")
            End If

            'Create an EncryptedData object and populate it.
            Dim edElement As New EncryptedData()
            edElement.LoadXml(encryptedElement)

            'Create a new EncryptedXml object.
            Dim exml As New EncryptedXml()

            'Decrypt the element using the symmetric key.
            Dim rgbOutput As Byte() = exml.DecryptData(edElement, Alg)

            'Replace the encryptedData element with the plaintext XML element.
            exml.ReplaceData(encryptedElement, rgbOutput)
        End Sub 'Decrypt

        ''' <summary>
        ''' IdentificationLevel.User gives a per-user id and every other level gives the machine id;
        ''' the result keys the Records map and becomes Record.ID.
        ''' </summary>
        Public Shared Function GetId(ByVal l As IdentificationLevel) As String
            Select Case l
                Case IdentificationLevel.User
                    Return GetUserId()
                Case Else
                    Return GetMachineId()
            End Select
        End Function

        ''' <summary>
        ''' Returns the name of the first subkey under the current user's IDENTITIES key. OpenSubKey
        ''' returns Nothing when the key is absent, so a missing key throws here, and so does an
        ''' empty subkey list.
        ''' </summary>
        Private Shared Function GetUserId() As String
            Dim key As RegistryKey = Registry.CurrentUser.OpenSubKey("IDENTITIES")
            Return key.GetSubKeyNames()(0)
        End Function

        ''' <summary>
        ''' Reads a binary hardware id value from HKEY_LOCAL_MACHINE and joins the decimal text of
        ''' each byte with no separator; for example, bytes {1, 23, 4} give "1234". A missing key or
        ''' value throws, for the same reason as in GetUserId.
        ''' </summary>
        Private Shared Function GetMachineId() As String
            Dim key As RegistryKey = Registry.LocalMachine.OpenSubKey("SOFTWARE\Microsoft\MSLicensing\HardwareID")
            Dim v As Byte() = DirectCast(key.GetValue("ClientHWID"), Byte())
            Dim s As New System.Text.StringBuilder

            For Each b As Byte In v
                s.Append(Convert.ToString(b))
            Next b
            Return s.ToString()
        End Function

        ''' <summary>
        ''' Backing field for Current; it stays Nothing until the first read of the property.
        ''' </summary>
        Private Shared instance As LicenceFile = Nothing


        ''' <summary>
        ''' One licence for one application, version and id. It holds the state, limits, contact
        ''' details and server settings, and performs the network exchanges that change them.
        ''' </summary>
        Public NotInheritable Class Record

            Private m_Application As String
            Private m_Version As String
            Private m_ID As String
            ''' <summary>
            ''' Date.MaxValue for Expiration or Provision means there is no limit; GetDescription
            ''' and CheckProvision rely on this value.
            ''' </summary>
            Private m_Expiration As Date = Date.MaxValue
            Private m_Provision As Date = Date.MaxValue
            ''' <summary>
            ''' Written by Save and read back by Load; nothing else in this class assigns it.
            ''' </summary>
            Private m_RegKey As String = "unregistered"
            Private m_Level As IdentificationLevel
            Private m_State As LicenceState = LicenceState.Unknown
            ''' <summary>
            ''' Friend so that LicenceFile can move LastAccess forward and use the password when it
            ''' authenticates to the database.
            ''' </summary>
            Friend m_LastAccess As Date
            Friend m_Password As String
            Private m_Name As String
            Private m_Company As String
            Private m_Address As String
            Private m_Email As String
            Private m_Phone As String
            Private m_DemoDays As Integer

            Private m_RegisterServerAddress As String
            Private m_RegisterEmail As String
            Private m_RegisterFax As String
            Private m_RegisterMail As String

            Private m_CanChangeServerAddress As Boolean
            Private m_ServerType As ServerTypes
            Private m_InterServerAddress As String
            Private m_InterServerPort As Integer
            Private m_InterServerPublic As String
            ''' <summary>
            ''' The time until which the intermediate server's cached public key is trusted;
            ''' Date.MinValue forces AuthenticateIntermediate on the next IntermediateResponse.
            ''' </summary>
            Private m_InterServerExpire As Date
            Private m_PublicKey As String
            Private m_Intermediate As Boolean
            ''' <summary>
            ''' The Number value from the last accepted server response; ProcessResult requires 0
            ''' for direct licences and more than 0 for intermediate ones.
            ''' </summary>
            Private m_Number As Integer
            Private m_Runs As Long
            ''' <summary>
            ''' m_TotalRuns of -1 means unlimited runs; IncrementRun, CheckValidity, ProcessResult
            ''' and RemainingRuns all treat -1 this way.
            ''' </summary>
            Private m_TotalRuns As Long

            ''' <summary>
            ''' Uses the same naming rule as LicenceFile.Load and Save, so all Authenticate calls
            ''' made by a record use the database that holds that record.
            ''' </summary>
            Public Function getDatabaseUser() As String
                If m_Intermediate Then
                    Return "ISERV_" + m_Application + m_Version
                Else
                    Return m_Application + m_Version
                End If
            End Function

            ''' <summary>
            ''' Builds a request document shaped as object, then Application and Version, then a
            ''' Request element holding the parameters. The calls must be made in the order New,
            ''' header, any number of addparameter, footer and then ToString, because doc is only
            ''' filled by footer.
            ''' </summary>
            Private Class Request

                Private strm As New MemoryStream
                Private w As XmlTextWriter
                Private doc As XmlDocument

                Public Sub New()
                    w = New XmlTextWriter(strm, System.Text.Encoding.UTF8)
                    doc = New XmlDocument

                    w.WriteStartDocument()
                    w.WriteStartElement("object")
                End Sub

                Public Sub header(r As Record)
                    w.WriteElementString("Application", r.Application)
                    w.WriteElementString("Version", r.Version)
                    w.WriteStartElement("Request")
                End Sub

                Public Sub addparameter(name As String, value As Object)
                    If TypeOf value Is Date Then
                        ' Dates travel as the Int64 from ToBinary written as text, which is the
                        ' same encoding that ProcessResult and Load read back with
                        ' Date.FromBinary; Check passes its time already converted, so it goes
                        ' through the ToString branch.
                        w.WriteElementString(name, CType(value, Date).ToBinary().ToString)
                    Else
                        ' value must not be Nothing, because ToString is called on it.
                        w.WriteElementString(name, value.ToString)
                    End If
                End Sub

                Public Sub footer(r As Record)
                    ' The two WriteEndElement calls close Request and then object.
                    w.WriteEndElement()
                    w.WriteEndElement()
                    w.WriteEndDocument()
                    w.Flush()

                    doc.PreserveWhitespace = True
                    strm.Position = 0
                    ' The written bytes are parsed back with whitespace kept, so ToString returns
                    ' the markup exactly as it was written.
                    doc.Load(strm)
                End Sub

                Public Overrides Function ToString() As String
                    Return doc.InnerXml
                End Function

                'Use RSA to encrypt a symmetric key and then encrypt an element 
                'with the symmetric key.
                Public Sub Encrypt(ByVal Doc As XmlDocument, ByVal ElementToEncryptName As String, ByVal EncryptionElementID As String, ByVal Alg As RSA, ByVal KeyName As String)

                    'Check the arguments. 
                    If Doc Is Nothing Then Throw New ArgumentNullException("Doc")
                    If ElementToEncryptName Is Nothing Then Throw New ArgumentNullException("ElementToEncrypt")
                    If EncryptionElementID Is Nothing Then Throw New ArgumentNullException("EncryptionElementID")
                    If Alg Is Nothing Then Throw New ArgumentNullException("Alg")
                    If KeyName Is Nothing Then Throw New ArgumentNullException("KeyName")

                    Dim elementToEncrypt As XmlElement
                    elementToEncrypt = TryCast(Doc.GetElementsByTagName(ElementToEncryptName)(0), XmlElement)

                    If elementToEncrypt Is Nothing Then
                        Throw New XmlException("The specified element was not found")
                    End If

                    Dim sessionKey As RijndaelManaged = Nothing

                    Try
                        'Create a new EncryptedXml object.
                        Dim exml As New EncryptedXml()

                        'IMPORTANT: never use the same symmetric key / initialization vector
                        'combination for encrypting multiple messages. This code uses
                        'Rijndael in CBC mode, and new values are generated for key and IV
                        'each message.

                        'Generate a session key to encrypt the XML element with.
                        sessionKey = New RijndaelManaged()
                        sessionKey.KeySize = 256

                        'Encrypt the element using the session key.
                        Dim encryptedElement As Byte() = exml.EncryptData(elementToEncrypt, sessionKey, False)

                        'Construct an EncryptedData object, populate it, and replace the
                        'XmlElement in the target XmlDocument. 
                        Dim edElement As New EncryptedData()
                        edElement.Type = EncryptedXml.XmlEncElementUrl
                        edElement.Id = EncryptionElementID

                        'Create an EncryptionMethod element so that the receiver knows which algorithm 
                        'to use for decryption. Use Rijndael 256.
                        edElement.EncryptionMethod = New EncryptionMethod(EncryptedXml.XmlEncAES256Url)

                        'Create an EncryptedKey element to hold the 
                        'symmetric Rijndael key for session encryption.
                        Dim ek As New EncryptedKey()

                        'Encrypt the Rijndael session key, using the public key and PKCS#1 v1.5 padding. 
                        Dim rgbEncryptedKey As Byte() = EncryptedXml.EncryptKey(sessionKey.Key, Alg, False)
                        ek.CipherData = New CipherData(rgbEncryptedKey)

                        ek.EncryptionMethod = New EncryptionMethod(EncryptedXml.XmlEncRSA15Url)

                        'Add a Reference to the encrypted element. The Reference.Uri cannot just be "#". 
                        Dim r As New DataReference()
                        ' The reference has to name the EncryptedData id, because a bare "#" would
                        ' not point to any element.
                        r.Uri = "#" + EncryptionElementID
                        ek.AddReference(r)

                        'Add the encrypted key to the EncryptedData object. 
                        edElement.KeyInfo.AddClause(New KeyInfoEncryptedKey(ek))

                        edElement.KeyInfo = New KeyInfo()

                        'Specify a KeyInfoName clause so the recipient knows which private key
                        'to decrypt the symmetric key with.
                        Dim kin As New KeyInfoName()
                        kin.Value = KeyName
                        ek.KeyInfo.AddClause(kin)

                        'Add the encrypted element data to the EncryptedData object.
                        edElement.CipherData.CipherValue = encryptedElement

                        'Replace the plaintext XmlElement with an EncryptedData XmlElement.
                        EncryptedXml.ReplaceElement(elementToEncrypt, edElement, False)
                    Catch ex As Exception
                        Throw ex
                    Finally
                        'Clear the session key in memory.
                        If sessionKey IsNot Nothing Then sessionKey.Clear()
                    End Try
                End Sub 'Encrypt
            End Class

            ''' <summary>
            ''' Points the record at a new intermediate server and drops the cached key, with the
            ''' expiry set to MinValue so that the next IntermediateResponse authenticates the
            ''' server first; unlike the InterServerAddress setter, it does not check
            ''' CanUseIntermediate.
            ''' </summary>
            Public Sub SetIntermediate(address As String, port As Integer)
                m_InterServerAddress = address
                m_InterServerPort = port
                m_InterServerPublic = ""
                m_InterServerExpire = Date.MinValue
            End Sub

            ''' <summary>
            ''' Sends a header-only request to the main server's List operation and returns the
            ''' response only if it is signed with m_PublicKey. A connection failure, bad XML, a
            ''' missing signature (VerifyXml throws) or a failed verification all return an empty
            ''' string.
            ''' </summary>
            Public Function RequestApplicationList() As String
                'On demande au serveur X, pour le serveur Intermediaire

                Try
                    Dim request = New Request
                    request.header(Me)
                    request.footer(Me)
                    Dim result = DirectResponse(request.ToString, ServiceFunction.List)

                    Dim check As New XmlDocument
                    check.XmlResolver = Nothing
                    check.LoadXml(result)
                    Dim key As New RSACryptoServiceProvider
                    key.FromXmlString(m_PublicKey)
                    If VerifyXml(check, key) Then Return result

                    Return ""
                Catch ex As Exception
                    Return ""
                End Try

            End Function

            ''' <summary>
            ''' Only a Granted or NeedProvision licence asks the main server's Certificate
            ''' operation. req becomes the inner XML of Public, alongside this record's ID, and the
            ''' raw response is returned without signature checking. Other states, or any exception
            ''' such as req not being well-formed XML, return an empty string.
            ''' </summary>
            Public Function RequestSignature(req As String) As String
                'On demande au serveur X, pour le serveur Intermediaire (Client side)

                Try
                    If State = LicenceState.Granted OrElse State = LicenceState.NeedProvision Then

                        Dim request = New XmlDocument
                        Dim rootElement = request.CreateElement("object")
                        Dim nmElement = request.CreateElement("Application")
                        Dim versionElement = request.CreateElement("Version")
                        Dim nm = request.CreateTextNode(m_Application)
                        Dim version = request.CreateTextNode(m_Version)
                        request.AppendChild(rootElement)
                        rootElement.AppendChild(nmElement)
                        nmElement.AppendChild(nm)
                        rootElement.AppendChild(versionElement)
                        versionElement.AppendChild(version)

                        Dim reqElement = request.CreateElement("Request")
                        Dim reqPublic = request.CreateElement("Public")
                        Dim idElement = request.CreateElement("ID")
                        Dim idValue = request.CreateTextNode(m_ID)

                        rootElement.AppendChild(reqElement)
                        reqElement.AppendChild(reqPublic)
                        reqPublic.InnerXml = req
                        reqElement.AppendChild(idElement)
                        idElement.AppendChild(idValue)

                        Return DirectResponse(request.InnerXml, ServiceFunction.Certificate)
                    End If
                Catch ex As Exception
                End Try
                Return ""
            End Function

            ''' <summary>
            ''' Opens a TCP connection to the intermediate server, sends the operation byte 4
            ''' followed by an object element with Application and Version, and reads the reply. If
            ''' the reply is signed with the main server's key, the intermediate server's public key
            ''' and its expiry are cached. A failed check returns False, and exceptions propagate to
            ''' the caller.
            ''' </summary>
            Public Function AuthenticateIntermediate() As Boolean
                Try
                    Dim sock = New TcpClient
                    ' IPAddress.Parse accepts only a literal IP address, so a host name in
                    ' InterServerAddress throws here.
                    sock.Connect(New IPEndPoint(IPAddress.Parse(m_InterServerAddress), m_InterServerPort))
                    Dim strm = sock.GetStream
                    Dim enc = New UTF8Encoding
                    strm.WriteByte(4)
                    ' UTF8Encoding(False) writes no byte order mark, so the XML starts right after
                    ' the operation byte.
                    Dim w = New System.Xml.XmlTextWriter(strm, New System.Text.UTF8Encoding(False))
                    w.WriteStartElement("object")
                    w.WriteElementString("Application", m_Application)
                    w.WriteElementString("Version", m_Version)
                    w.WriteEndElement()
                    w.Flush()
                    Dim buf() As Byte = New Byte(4096) {}
                    Dim ret As String = ""
                    strm.ReadTimeout = 10000
                    ' The first read waits at most 10 seconds; after that, further reads happen
                    ' only while data is already available on the stream.
                    strm.Read(buf, 0, 4096)
                    ret = enc.GetString(buf)
                    Array.Clear(buf, 0, 4096)
                    While strm.DataAvailable
                        strm.Read(buf, 0, 4096)
                        ret = ret + enc.GetString(buf)
                        Array.Clear(buf, 0, 4096)
                    End While
                    strm.Close()

                    Dim result = New XmlDocument
                    result.XmlResolver = Nothing
                    result.LoadXml(ret)

                    Dim key As New RSACryptoServiceProvider
                    key.FromXmlString(m_PublicKey)
                    If VerifyXml(result, key) Then
                        ' The Public child holds the intermediate server's RSA key as XML, which
                        ' ProcessResult later loads for responses that arrive through the
                        ' intermediate server.
                        m_InterServerPublic = result.SelectSingleNode("/object/Public").InnerXml
                        ' Expire uses the same ToBinary encoding as the request dates.
                        m_InterServerExpire = Date.FromBinary(Long.Parse(result.SelectSingleNode("/object/Expire").InnerText))
                        Return True
                    Else
                        Return False
                    End If
                Catch ex As Exception
                    Throw ex
                End Try
            End Function

            ''' <summary>
            ''' First makes sure the intermediate server's key is still within its expiry,
            ''' re-authenticating if not. Any failure there, including the FakeIntermediateException
            ''' raised after the warning box, is turned into NoConnectionException. It then opens a
            ''' new connection and sends the operation byte and the UTF-8 request: 2 for Check, 3
            ''' for Provision, 1 for Register. Other functions send nothing before reading.
            ''' </summary>
            Public Function IntermediateResponse(param As String, func As ServiceFunction) As String
                Try
                    'Check the validity time of the public key stored
                    If m_InterServerExpire < Date.UtcNow Then
                        'If expired, re-check it
                        If Not AuthenticateIntermediate() Then
                            MsgBox(My.Resources.Resource.WrongIntermediate, MsgBoxStyle.Exclamation)
                            Throw New FakeIntermediateException()
                        End If
                    End If
                Catch ex As Exception
                    Throw New NoConnectionException()
                End Try
                Try
                    Dim sock = New TcpClient
                    sock.Connect(New IPEndPoint(IPAddress.Parse(m_InterServerAddress), m_InterServerPort))
                    Dim strm = sock.GetStream
                    Dim enc = New UTF8Encoding
                    Dim buftmp = enc.GetBytes(param)
                    If func = ServiceFunction.Check Then
                        strm.WriteByte(2)
                        strm.Write(buftmp, 0, buftmp.Length)
                    End If
                    If func = ServiceFunction.Provision Then
                        strm.WriteByte(3)
                        strm.Write(buftmp, 0, buftmp.Length)
                    End If
                    If func = ServiceFunction.Register Then
                        strm.WriteByte(1)
                        strm.Write(buftmp, 0, buftmp.Length)
                    End If
                    strm.Flush()
                    Dim buf() As Byte = New Byte(4096) {}
                    Dim ret As String = ""
                    ' Reading stops only when the server closes the connection and Read returns 0,
                    ' so the whole reply is gathered before it is returned.
                    While strm.Read(buf, 0, 4096) > 0
                        ret = ret + enc.GetChars(buf)
                        Array.Clear(buf, 0, 4096)
                    End While
                    strm.Close()
                    Return ret
                Catch ex As Exception
                    Throw New NoConnectionException()
                End Try
            End Function

            ''' <summary>
            ''' Prefers the intermediate server when the server type allows it and an address is
            ''' set. On any failure it falls back to the main server if direct use is allowed, or
            ''' rethrows otherwise. The Boolean comes from ProcessResult, told which public key to
            ''' verify with; with no usable server it shows NoServer and returns False.
            ''' </summary>
            Public Function GetResponse(req As String, func As ServiceFunction) As Boolean
                'Se connecter au serveur
                'Attendre la réponse
                'Traiter la réponse
                If CanUseIntermediate() AndAlso m_InterServerAddress <> "" Then
                    Try
                        Return ProcessResult(IntermediateResponse(req, func), True)
                    Catch ex As Exception
                        If CanUseDirect() Then
                            Return ProcessResult(DirectResponse(req, func), False)
                        Else
                            Throw ex
                        End If
                    End Try
                Else
                    If CanUseDirect() Then
                        Return ProcessResult(DirectResponse(req, func), False)
                    Else
                        MsgBox(My.Resources.Resource.NoServer, MsgBoxStyle.Exclamation)
                        Return False
                    End If
                End If
            End Function

            ''' <summary>
            ''' Calls the SOAP operation of the same name on m_RegisterServerAddress over a basic
            ''' HTTP binding; any service error becomes NoConnectionException. The Using block
            ''' disposes the client, and only a value outside the five enum members reaches the
            ''' final empty return.
            ''' </summary>
            Public Function DirectResponse(param As String, func As ServiceFunction) As String
                Dim localBinding As BasicHttpBinding = New BasicHttpBinding
                Dim remoteAddress As EndpointAddress = New EndpointAddress(m_RegisterServerAddress)
                Dim cl As LicenceSoapClient = New LicenceSoapClient(localBinding, remoteAddress)
                Dim ret As String

                Using cl
                    Try

                        If func = ServiceFunction.Check Then
                            ret = cl.Check(param)
                            Return ret
                        End If

                        If func = ServiceFunction.Provision Then
                            ret = cl.Provision(param)
                            Return ret
                        End If

                        If func = ServiceFunction.Register Then
                            ret = cl.Register(param)
                            Return ret
                        End If

                        If func = ServiceFunction.Certificate Then
                            ret = cl.Certificate(param)
                            Return ret
                        End If

                        If func = ServiceFunction.List Then
                            ret = cl.List(param)
                            Return ret
                        End If

                    Catch ex As Exception
                        Throw New NoConnectionException()
                    End Try
                End Using
                Return ""
            End Function

            ''' <summary>
            ''' Shows a SendingProvision form without waiting for it to close.
            ''' </summary>
            Protected Sub LoadWindow()
                Dim f = New SendingProvision
                f.Show()
            End Sub

            ''' <summary>
            ''' These enum values are not the bytes sent to the intermediate server;
            ''' IntermediateResponse writes those codes explicitly.
            ''' </summary>
            Public Enum ServiceFunction
                Register
                Check
                Provision
                Certificate
                List
            End Enum

            ''' <summary>
            ''' The counter only grows while it is below the total, so with TotalRuns -1 it stays
            ''' unchanged. For example, Runs 9 and TotalRuns 10 with qty 1 becomes 10, and
            ''' CheckValidity then sees the limit reached and expires the record.
            ''' </summary>
            Friend Sub IncrementRun(Optional qty As Long = 1)
                If m_Runs < m_TotalRuns Then m_Runs = m_Runs + qty
                CheckValidity()
            End Sub

            ''' <summary>
            ''' Authenticates to the database, invalidates a valid licence when a breach is flagged,
            ''' and then reports usage to the server, which replies with a new state through
            ''' ProcessResult. Every error, including a DatabaseConnectionException thrown inside
            ''' the Try, runs CheckValidity and is rethrown only when force is True.
            ''' </summary>
            Friend Sub Check(Optional force As Boolean = False)
                '
                'The client sent : 
                '  (encrypted) ID, Local Id, time, number of runs, licence valid/invalid
                '  Version of the client
                '  Add D to the request if time<LastServer
                'The server checks :
                '  That the ID exists
                '  That the time is valid
                '  That the version is new enough
                'The server gives a new licence, with
                '  Need to update
                '  Need a new provision
                '
                Try

                    If database.Authenticate(getDatabaseUser(), m_Password) Then
                        'Check database breach
                        If IsValidLicence(State) Then
                            If database.CheckBreach() Then MakeInvalid()
                        End If
                    Else
                        Throw New DatabaseConnectionException(getDatabaseUser())
                    End If

                    'Connect to the server

                    Dim r = New Request()
                    r.header(Me)

                    ' Used carries the local run count, and ProcessResult replaces it with the
                    ' server's Used value.
                    r.addparameter("Used", m_Runs)

                    'Send the client time to make longer evaluations impossible
                    r.addparameter("Time", Date.Now.ToUniversalTime().ToBinary().ToString())
                    r.addparameter("ID", ID)

                    'Check service breach
                    If database.CheckBreach() Then r.addparameter("Tmp", " ")

                    r.footer(Me)
                    Dim param As String = r.ToString

                    If GetResponse(param, ServiceFunction.Check) Then database.ClearBreach()
                Catch ex As Exception
                    CheckValidity()
                    If force Then Throw ex
                End Try
            End Sub

            ''' <summary>
            ''' Sets the expiration to now and moves each valid state to its expired counterpart:
            ''' Demo to DemoExpired, Granted and NeedProvision to Expired, WaitResponse to
            ''' WaitResponseExpired. In any other state the expiration still moves to now but the
            ''' state is left as it is.
            ''' </summary>
            Private Sub MakeExpired()
                m_Expiration = Date.Now

                Select Case State
                    Case LicenceState.Demo
                        m_State = LicenceState.DemoExpired
                    Case LicenceState.Granted
                        m_State = LicenceState.Expired
                    Case LicenceState.NeedProvision
                        m_State = LicenceState.Expired
                    Case LicenceState.WaitResponse
                        m_State = LicenceState.WaitResponseExpired
                    Case Else
                        'On foire ou la licence a déjà expiré
                        Return
                End Select

            End Sub

            ''' <summary>
            ''' Once MakeExpired has run, the state is no longer valid, so the Check below does not
            ''' re-enter MakeInvalid through its breach test; it still reports to the server with
            ''' the Tmp marker, and its errors are swallowed because force is False.
            ''' </summary>
            Private Sub MakeInvalid()
                'Licence is Invalid and cannot be returned as valid again
                'Check is done
                MakeExpired()
                m_Expiration = Date.Now
                Check()
            End Sub

            ''' <summary>
            ''' Acts only on valid states, and throws DatabaseConnectionException, which is not
            ''' caught here, when authentication fails. A breach invalidates the licence. Otherwise
            ''' the licence expires when the date has passed or the run limit is reached, and Check
            ''' then tells the server, whose response may set a new state.
            ''' </summary>
            Friend Sub CheckValidity()
                'Checke que :
                'personne n'a réutilisé une vieille licence
                'on a pas dépassé la date
                'on a pas dépassé le nombre de Runs
                'demo pas dépassée
                If database.Authenticate(getDatabaseUser(), m_Password) Then
                    If IsValidLicence(State) Then
                        If database.CheckBreach() Then
                            MakeInvalid()
                        Else
                            ' Examples: TotalRuns 10 with Runs 10 expires; TotalRuns -1 leaves
                            ' only the date test; Expiration at Date.MaxValue never passes
                            ' Date.Now.
                            If Date.Now > Expiration OrElse (m_Runs = m_TotalRuns AndAlso m_TotalRuns <> -1) Then
                                MakeExpired()
                                Check()
                            End If
                        End If
                    End If
                Else
                    Throw New DatabaseConnectionException(getDatabaseUser())
                End If
            End Sub

            ''' <summary>
            ''' Without an intermediate server, a Granted licence needs provision once its provision
            ''' date is more than 15 days before the reference day. The reference day is the earlier
            ''' of m_GlobalLastAcceess and LastAccess. For example, Provision at day D-16 against a
            ''' reference day D becomes NeedProvision, while D-15 does not.
            ''' </summary>
            Friend Sub CheckProvision()
                'Check le besoin de provision

                If State = LicenceState.Granted And m_InterServerAddress = "" Then
                    Dim refday As Date = LicenceFile.Current.m_GlobalLastAcceess
                    If refday > LastAccess Then refday = LastAccess
                    If Provision < refday.AddDays(-15) Then m_State = LicenceState.NeedProvision
                End If
                ' With an intermediate server set, the test is not tied to the current state: any
                ' record whose provision date is before today becomes NeedProvision. A Provision
                ' of Date.MaxValue never triggers this.
                If Not m_InterServerAddress = "" Then
                    If Provision < Date.Today Then m_State = LicenceState.NeedProvision
                End If

            End Sub

            ''' <summary>
            ''' Adds data to the stored provision through database.AddProv, after authenticating
            ''' under this record's database name.
            ''' </summary>
            Friend Sub AddProvision(data As String)
                If Not database.Authenticate(getDatabaseUser(), m_Password) Then Throw New DatabaseConnectionException(getDatabaseUser())
                database.AddProv(data)
            End Sub

            ''' <summary>
            ''' Sends the stored provision data with the ID, plus a ProvTmp marker when a provision
            ''' breach is flagged. On an accepted response the breach flag and the stored provision
            ''' are cleared. Either way Check runs afterwards to refresh the state, and
            ''' DatabaseConnectionException is thrown before anything is sent if authentication
            ''' fails.
            ''' </summary>
            Friend Function DataProvision() As Boolean
                'Check breach during provision
                If Not database.Authenticate(getDatabaseUser(), m_Password) Then Throw New DatabaseConnectionException(getDatabaseUser())

                Dim r = New Request
                r.header(Me)
                r.addparameter("ID", ID)
                r.addparameter("Provision", GetProvision())
                If database.CheckProvBreach() Then r.addparameter("ProvTmp", " ")
                r.footer(Me)

                If Me.GetResponse(r.ToString, ServiceFunction.Provision) Then
                    database.ClearProvBreach()
                    database.ClearProv()
                    Check()
                    Return True
                Else
                    Check()
                    Return False
                End If
            End Function

            ''' <summary>
            ''' A record counts as registered once Name holds a non-empty string; Nothing and ""
            ''' both count as unregistered.
            ''' </summary>
            Friend Function isRegistered() As Boolean
                If m_Name Is Nothing OrElse m_Name.Equals("") Then
                    Return False
                Else
                    Return True
                End If
            End Function

            ''' <summary>
            ''' Stores the contact details and marks the licence as waiting: a valid state becomes
            ''' WaitResponse, and an invalid one becomes WaitResponseExpired with the expiration
            ''' pulled back to now if it was later. It then sends the registration request and runs
            ''' Check if the request is accepted. All errors, including a lost connection, are
            ''' swallowed, so the record keeps its waiting state.
            ''' </summary>
            Friend Sub Register(name As String,
                         company As String,
                         address As String,
                         email As String,
                         phone As String)

                m_Name = name
                m_Company = company
                m_Address = address
                m_Email = email
                m_Phone = phone

                If IsValidLicence(m_State) Then
                    m_State = LicenceState.WaitResponse
                Else
                    m_State = LicenceState.WaitResponseExpired
                    If Date.Now < m_Expiration Then m_Expiration = Date.Now
                End If

                Try
                    If Me.GetResponse(Me.GetRegistrationKey, ServiceFunction.Register) Then Check()
                Catch ex As Exception

                End Try

            End Sub

            ''' <summary>
            ''' The key is processed as a main-server response (isIntermediate False), so it must be
            ''' signed with m_PublicKey or use one of the OK_ or ERROR_ text markers.
            ''' </summary>
            Friend Function ApplyKey(key As String) As Boolean
                Return Me.ProcessResult(key, False)
            End Function

            ''' <summary>
            ''' Builds the registration request with ID and the contact fields; Register sends this
            ''' same string to the server.
            ''' </summary>
            Friend Function GetRegistrationKey() As String
                Dim req = New Request
                req.header(Me)
                req.addparameter("ID", ID)
                req.addparameter("Name", Name)
                req.addparameter("Company", Company)
                req.addparameter("Address", Address)
                req.addparameter("Email", Email)
                req.addparameter("Phone", Phone)
                req.footer(Me)
                Dim ret = req.ToString
                Return ret
            End Function

            ''' <summary>
            ''' Returns the provision data stored in the database for this record, after
            ''' authenticating under its database name.
            ''' </summary>
            Friend Function GetProvision() As String
                If Not database.Authenticate(getDatabaseUser(), m_Password) Then Throw New DatabaseConnectionException(getDatabaseUser())
                Return database.LoadProv()
            End Function

            ''' <summary>
            ''' Used only before Record.Load, which reads every other field from stored XML and
            ''' overwrites m_ServerType as well.
            ''' </summary>
            Protected Friend Sub New(lic As Licenceable)
                m_ServerType = lic.ServerType
                m_Password = lic.Password
                m_Number = 0
            End Sub

            ''' <summary>
            ''' Builds a new record. With valid True it is a Demo expiring DemoDays after today's
            ''' midnight, so DemoDays 30 gives today plus 30 days. With valid False it is a
            ''' DemoExpired record expiring today. No intermediate server is set, the port defaults
            ''' to 8080, and Provision stays at Date.MaxValue.
            ''' </summary>
            Protected Friend Sub New(lic As Licenceable, valid As Boolean)
                m_Application = lic.Application
                m_Version = lic.Version
                m_ID = GetId(lic.Level)
                m_Level = lic.Level

                If valid Then
                    m_State = LicenceState.Demo
                    m_Expiration = Date.Today.AddDays(lic.DemoDays)
                Else
                    m_State = LicenceState.DemoExpired
                    m_Expiration = Date.Today
                End If
                m_DemoDays = lic.DemoDays
                m_CanChangeServerAddress = lic.CanChangeServerAddress
                m_ServerType = lic.ServerType

                m_RegisterServerAddress = lic.RegisterServerAddress
                m_RegisterEmail = lic.RegisterEmail
                m_RegisterFax = lic.RegisterFax
                m_RegisterMail = lic.RegisterMail
                m_TotalRuns = lic.RunLimit

                m_InterServerAddress = ""
                m_InterServerPublic = ""
                m_InterServerPort = 8080

                m_LastAccess = Date.Today
                m_PublicKey = lic.PublicKey
                m_Password = lic.Password
                m_Number = 0
                m_Runs = 0
                m_Intermediate = lic.Intermediate
            End Sub

            ''' <summary>
            ''' OK_PROV or OK_REGISTER anywhere in the text returns True without changing state.
            ''' These markers are tested first, so such a string wins even if it also starts with
            ''' ERROR_. A response starting with ERROR_ shows the matching message and returns
            ''' False. Anything else must be XML signed with the intermediate server's key or the
            ''' main server's key, and only then are the state, counters, dates and contact details
            ''' updated.
            ''' </summary>
            Private Function ProcessResult(res As String, isIntermediate As Boolean) As Boolean
                'Traite la réponse
                'Verifie la signature
                'Fait les maj
                'Dis que ca sera valide dans X jours
                'Affiche un texte
                If res.Contains("OK_PROV") Then
                    Return True
                End If
                If res.Contains("OK_REGISTER") Then
                    Return True
                End If

                If res.StartsWith("ERROR_") Then
                    If res.Contains("ERROR_TIME") Then
                        MsgBox(My.Resources.Resource.ErrorTime)
                        Return False
                    End If
                    If res.Contains("ERROR_PROV") Then
                        MsgBox(My.Resources.Resource.ErrorProvUnknown)
                        Return False
                    End If
                    If res.Contains("ERROR_NOPROV") Then
                        MsgBox(My.Resources.Resource.ErrorNoProv)
                        Return False
                    End If
                    If res.Contains("ERROR_REGISTER") Then
                        ' An ERROR_REGISTER answer sends the registration again with the stored
                        ' details, unless the licence is still Demo or DemoExpired.
                        If m_State <> LicenceState.Demo AndAlso m_State <> LicenceState.DemoExpired Then
                            Register(m_Name, m_Company, m_Address, m_Email, m_Phone)
                        End If
                        Return False
                    End If
                    If res.Contains("ERROR_NOMORE") Then
                        MsgBox(My.Resources.Resource.ErrorInterOutOfLicence)
                        Return False
                    End If
                    If res.Contains("ERROR_NOTGRANTED") Then
                        MsgBox(My.Resources.Resource.NotGranted)
                        Return False
                    End If
                    If res.Contains("ERROR_NOVALID") Then
                        MsgBox(My.Resources.Resource.ErrorInterNoValid)
                        Return False
                    End If
                    ' An unrecognised ERROR_ code shows the raw response beneath the generic
                    ' message.
                    MsgBox(My.Resources.Resource.ErrorUnknown & Environment.NewLine & res)
                    Return False
                End If
                Try
                    Dim result = New XmlDocument
                    result.XmlResolver = Nothing
                    result.LoadXml(res)

                    Dim key As New RSACryptoServiceProvider
                    If isIntermediate Then
                        key.FromXmlString(m_InterServerPublic)
                    Else
                        key.FromXmlString(m_PublicKey)
                    End If
                    If VerifyXml(result, key) Then
                        ' Direct licences must receive Number 0 and intermediate licences a
                        ' positive Number; for example, an intermediate record that receives 0
                        ' returns False with its state untouched.
                        Dim nb = Integer.Parse(result.SelectSingleNode("/object/Number").InnerText)
                        If Not m_Intermediate AndAlso nb > 0 Then Return False
                        If m_Intermediate AndAlso nb = 0 Then Return False

                        Dim res_exp = result.SelectSingleNode("/object/Result").InnerText
                        ' Only the three known Result values are accepted: Denied becomes Expired,
                        ' Granted stays Granted and WaitProvision becomes NeedProvision. Fields
                        ' are assigned one after another, so a missing node after this point
                        ' returns False through the Catch with the earlier fields already changed.
                        Select Case res_exp
                            Case "Denied"
                                m_State = LicenceState.Expired
                            Case "Granted"
                                m_State = LicenceState.Granted
                            Case "WaitProvision"
                                m_State = LicenceState.NeedProvision
                            Case Else
                                'Error !! Unknown Expiration status
                                Return False
                        End Select
                        m_Number = nb
                        m_Runs = Long.Parse(result.SelectSingleNode("/object/Used").InnerText)
                        m_TotalRuns = Long.Parse(result.SelectSingleNode("/object/TotalRuns").InnerText)
                        ' The server's counts can expire a Granted answer: for example, TotalRuns
                        ' 10 with Used 10 gives Expired, and TotalRuns -1 never expires on runs.
                        If m_TotalRuns <= m_Runs AndAlso m_TotalRuns <> -1 Then
                            m_State = LicenceState.Expired
                        End If

                        If State = LicenceState.Expired Or State = LicenceState.Granted Or State = LicenceState.NeedProvision Then
                            ' NeedExpiration False clears any end date to Date.MaxValue, and
                            ' NeedProvision False does the same for the provision date.
                            Dim needexp As Boolean = Boolean.Parse(result.SelectSingleNode("/object/NeedExpiration").InnerText)
                            If needexp Then
                                Dim exp = [Date].FromBinary(Long.Parse(result.SelectSingleNode("/object/ExpirationDate").InnerText))
                                m_Expiration = exp
                            Else
                                m_Expiration = Date.MaxValue
                            End If

                            Dim needprov As Boolean = Boolean.Parse(result.SelectSingleNode("/object/NeedProvision").InnerText)
                            If needprov Then
                                Dim prov = [Date].FromBinary(Long.Parse(result.SelectSingleNode("/object/ProvisionDate").InnerText))
                                m_Provision = prov
                            Else
                                m_Provision = Date.MaxValue
                            End If
                        End If
                        ' Contact fields missing from the response are cleared to "", while the
                        ' registration addresses below keep their current values when absent.
                        m_Name = GetValueWithDefault(result, "Name", "")
                        m_Company = GetValueWithDefault(result, "Company", "")
                        m_Address = GetValueWithDefault(result, "Address", "")
                        m_Phone = GetValueWithDefault(result, "Phone", "")
                        m_Email = GetValueWithDefault(result, "Email", "")

                        m_RegisterServerAddress = GetValueWithDefault(result, "RegisterServerAddress", m_RegisterServerAddress)
                        m_RegisterEmail = GetValueWithDefault(result, "RegisterEmail", m_RegisterEmail)
                        m_RegisterFax = GetValueWithDefault(result, "RegisterFax", m_RegisterFax)
                        m_RegisterMail = GetValueWithDefault(result, "RegisterMail", m_RegisterMail)

                        ' A response from the intermediate server whose expiration has already
                        ' passed expires the record immediately and warns the user.
                        If isIntermediate AndAlso IsValidLicence(Me.State) AndAlso Date.Now > m_Expiration Then
                            MakeExpired()
                            MsgBox(My.Resources.Resource.AlreadyExpired, MsgBoxStyle.Exclamation)
                        End If
                    Else
                        Return False
                    End If
                Catch ex As Exception
                    Return False
                End Try

                Return True
            End Function

            ''' <summary>
            ''' Looks up a direct child of the object root by name; a missing node or empty text
            ''' returns the supplied default.
            ''' </summary>
            Private Function GetValueWithDefault(doc As XmlDocument, Name As String, Value As String) As String
                Dim node = doc.SelectSingleNode("/object/" & Name)
                If node Is Nothing Then Return Value
                Dim text = node.InnerText
                If text.Equals("") Then Return Value

                Return text
            End Function

            ''' <summary>
            ''' Exactly one Signature element must be present, otherwise CryptographicException is
            ''' thrown. ProcessResult and RequestApplicationList catch that exception, while
            ''' AuthenticateIntermediate lets it propagate. The signature must also cover the
            ''' document root before the RSA check is made.
            ''' </summary>
            Public Function VerifyXml(ByVal Doc As XmlDocument,
                                      ByVal Key As RSA) As Boolean
                ' Check arguments. 
                If Doc Is Nothing Then Throw New ArgumentException("Doc")
                If Key Is Nothing Then Throw New ArgumentException("Key")

                ' Create a new SignedXml object and pass it 
                ' the XML document class. 
                Dim signedXml As New SignedXml(Doc)

                ' Find the "Signature" node and create a new 
                ' XmlNodeList object. 
                Dim nodeList As XmlNodeList = Doc.GetElementsByTagName("Signature")

                ' Throw an exception if no signature was found. 
                If nodeList.Count <= 0 Then
                    Throw New CryptographicException("Verification failed: No Signature was found in the document.")
                End If

                ' Only one signature for the entire XML document is supported.
                ' Throw an exception if more than one signature was found. 
                If nodeList.Count >= 2 Then
                    Throw New CryptographicException("Verification failed: More that one signature was found for the document.")
                End If

                ' Load the first <signature> node. 
                signedXml.LoadXml(CType(nodeList(0), XmlElement))

                ' The signature must cover the whole document that is read afterwards.
                If Not CoversDocumentRoot(signedXml, Doc) Then Return False

                ' Check the signature. Return the result. 
                Return signedXml.CheckSignature(Key)
            End Function 'VerifyXml

            ''' <summary>
            ''' Callers read values from under the root after verifying, so a signature must cover
            ''' the whole document. An empty reference URI means the whole document, and a "#id"
            ''' reference counts only when that id resolves to the root element. For example, a root
            ''' with Id "a" and reference "#a" passes, while "#b" naming a child does not. Entries
            ''' that are not references, or have no URI, are skipped.
            ''' </summary>
            Private Shared Function CoversDocumentRoot(ByVal signedXml As SignedXml, ByVal Doc As XmlDocument) As Boolean
                If Doc.DocumentElement Is Nothing Then Return False
                For Each ref As Object In signedXml.SignedInfo.References
                    Dim reference = TryCast(ref, Reference)
                    If reference Is Nothing OrElse reference.Uri Is Nothing Then Continue For
                    If reference.Uri.Length = 0 Then Return True
                    If reference.Uri.StartsWith("#") AndAlso reference.Uri.Length > 1 Then
                        If signedXml.GetIdElement(Doc, reference.Uri.Substring(1)) Is Doc.DocumentElement Then Return True
                    End If
                Next
                Return False
            End Function

            ''' <summary>
            ''' True only for server types Both and Intermediate.
            ''' </summary>
            Public Function CanUseIntermediate() As Boolean
                If m_ServerType <> ServerTypes.Both AndAlso m_ServerType <> ServerTypes.Intermediate Then Return False
                Return True
            End Function

            ''' <summary>
            ''' True only for server types Both and Direct.
            ''' </summary>
            Public Function CanUseDirect() As Boolean
                If m_ServerType <> ServerTypes.Both AndAlso m_ServerType <> ServerTypes.Direct Then Return False
                Return True
            End Function


            Public ReadOnly Property Application As String
                Get
                    Return m_Application
                End Get
            End Property

            Public ReadOnly Property Version As String
                Get
                    Return m_Version
                End Get
            End Property

            Public ReadOnly Property ID As String
                Get
                    Return m_ID
                End Get
            End Property

            Public ReadOnly Property Level As IdentificationLevel
                Get
                    Return m_Level
                End Get
            End Property

            Public ReadOnly Property DemoDays As Integer
                Get
                    Return m_DemoDays
                End Get
            End Property

            Public Property RegisterServerAddress As String
                Get
                    Return m_RegisterServerAddress
                End Get
                Set(value As String)
                    ' When CanChangeServerAddress is False the new value is ignored without any
                    ' error.
                    If Me.CanChangeServerAddress Then
                        m_RegisterServerAddress = value
                    End If
                End Set
            End Property

            Public ReadOnly Property CanChangeServerAddress As Boolean
                Get
                    Return m_CanChangeServerAddress
                End Get
            End Property

            Public ReadOnly Property ServerType As ServerTypes
                Get
                    Return m_ServerType
                End Get
            End Property

            Public ReadOnly Property Intermediate As Boolean
                Get
                    Return m_Intermediate
                End Get
            End Property

            Public Property InterServerAddress As String
                Get
                    Return m_InterServerAddress
                End Get
                Set(value As String)
                    ' Ignored unless intermediate use is allowed. A new address clears the cached
                    ' key and sets the expiry to MinValue, so the next request authenticates the
                    ' new server first.
                    If Me.CanUseIntermediate Then
                        m_InterServerAddress = value
                        m_InterServerExpire = Date.MinValue
                        m_InterServerPublic = ""
                    End If
                End Set
            End Property

            Public Property InterServerPort As Integer
                Get
                    Return m_InterServerPort
                End Get
                Set(value As Integer)
                    ' Unlike the address setter, this keeps the cached key and expiry.
                    m_InterServerPort = value
                End Set
            End Property

            Public ReadOnly Property InterServerPublicKey As String
                Get
                    Return m_InterServerPublic
                End Get
            End Property

            Public ReadOnly Property InterServerExpire As Date
                Get
                    Return m_InterServerExpire
                End Get
            End Property

            Public ReadOnly Property Expiration As Date
                Get
                    Return m_Expiration
                End Get
            End Property

            ''' <summary>
            ''' With a limit, the result is the runs left, for example TotalRuns 10 and Runs 4 give
            ''' 6; without a limit (TotalRuns -1) it is -1.
            ''' </summary>
            Public ReadOnly Property RemainingRuns As Long
                Get
                    If m_TotalRuns > -1 Then
                        Return m_TotalRuns - m_Runs
                    End If
                    Return -1
                End Get
            End Property

            Public ReadOnly Property Provision As Date
                Get
                    Return m_Provision
                End Get
            End Property

            Public ReadOnly Property RegKey As String
                Get
                    Return m_RegKey
                End Get
            End Property

            Public ReadOnly Property Number As Integer
                Get
                    Return m_Number
                End Get
            End Property

            Public ReadOnly Property State As LicenceState
                Get
                    Return m_State
                End Get
            End Property

            Public ReadOnly Property LastAccess As Date
                Get
                    Return m_LastAccess
                End Get
            End Property

            Public Property Name As String
                Get
                    Return m_Name
                End Get
                Set(value As String)
                    m_Name = value
                End Set
            End Property

            Public Property Company As String
                Get
                    Return m_Company
                End Get
                Set(value As String)
                    m_Company = value
                End Set
            End Property

            Public Property Address As String
                Get
                    Return m_Address
                End Get
                Set(value As String)
                    m_Address = value
                End Set
            End Property

            Public Property Email As String
                Get
                    Return m_Email
                End Get
                Set(value As String)
                    m_Email = value
                End Set
            End Property

            Public Property Phone As String
                Get
                    Return m_Phone
                End Get
                Set(value As String)
                    m_Phone = value
                End Set
            End Property

            ''' <summary>
            ''' Writes format version 5 and then the fields in exactly the order Load reads them,
            ''' since Load uses sequential ReadElementString calls. Adding a field therefore means
            ''' raising Ver and adding a matching version branch in Load. LastAccess is raised to
            ''' m_GlobalLastAcceess before it is written.
            ''' </summary>
            Friend Sub Save(w As XmlTextWriter)
                w.WriteElementString("Ver", "5")
                w.WriteElementString("Application", m_Application)
                w.WriteElementString("Version", m_Version)
                w.WriteElementString("ID", m_ID.ToString)
                w.WriteElementString("Expiration", m_Expiration.ToBinary.ToString)
                w.WriteElementString("Provision", m_Provision.ToBinary.ToString)
                w.WriteElementString("RegKey", m_RegKey)
                w.WriteElementString("Level", [Enum].GetName(GetType(IdentificationLevel), m_Level))
                w.WriteElementString("State", [Enum].GetName(GetType(LicenceState), m_State))
                If LicenceFile.Current.m_GlobalLastAcceess > m_LastAccess Then
                    m_LastAccess = LicenceFile.Current.m_GlobalLastAcceess
                End If
                w.WriteElementString("LastAccess", m_LastAccess.ToBinary.ToString)
                w.WriteElementString("Number", m_Number.ToString)
                w.WriteElementString("Name", m_Name)
                w.WriteElementString("Company", m_Company)
                w.WriteElementString("Address", m_Address)
                w.WriteElementString("Email", m_Email)
                w.WriteElementString("Phone", m_Phone)
                w.WriteElementString("DemoDays", m_DemoDays.ToString)
                w.WriteElementString("RegisterServerAddress", m_RegisterServerAddress)
                w.WriteElementString("RegisterEmail", m_RegisterEmail)
                w.WriteElementString("RegisterFax", m_RegisterFax)
                w.WriteElementString("RegisterMail", m_RegisterMail)
                w.WriteElementString("CanChangeServerAddress", m_CanChangeServerAddress.ToString)
                w.WriteElementString("Runs", m_Runs.ToString)
                w.WriteElementString("TotalRuns", m_TotalRuns.ToString)
                w.WriteElementString("ServerType", [Enum].GetName(GetType(ServerTypes), m_ServerType))
                w.WriteElementString("Intermediate", m_Intermediate.ToString)
                w.WriteElementString("InterServerAddress", m_InterServerAddress)
                w.WriteElementString("InterServerPort", m_InterServerPort.ToString)
                w.WriteElementString("InterServerExpire", m_InterServerExpire.ToBinary.ToString)
                w.WriteElementString("InterServerPublic", m_InterServerPublic)
                w.WriteElementString("PublicKey", m_PublicKey)
            End Sub

            ''' <summary>
            ''' Reads the fields in a fixed order, and a missing Ver element means version 0. Older
            ''' formats are handled as follows: below 1 only ServerAddress is read; below 2
            ''' CanUseLicenceServer is skipped and Direct is assumed; below 3 there is no Number and
            ''' the licence is not intermediate; below 4 LicenceServerAddress is read with port
            ''' 8080; below 5 there is no run limit. Any out-of-order or malformed element throws,
            ''' and LicenceFile.Load turns that into an expired demo.
            ''' </summary>
            Friend Sub Load(r As XmlTextReader)
                Dim Version As Integer = 0
                If r.Name.Equals("Ver") Then
                    Version = Integer.Parse(r.ReadElementString("Ver"))
                End If
                m_Application = r.ReadElementString("Application")
                m_Version = r.ReadElementString("Version")

                m_ID = r.ReadElementString("ID")
                m_Expiration = [Date].FromBinary(Long.Parse(r.ReadElementString("Expiration")))
                m_Provision = [Date].FromBinary(Long.Parse(r.ReadElementString("Provision")))
                m_RegKey = r.ReadElementString("RegKey")
                m_Level = CType(System.Enum.Parse(GetType(IdentificationLevel), r.ReadElementString("Level")), IdentificationLevel)
                m_State = CType(System.Enum.Parse(GetType(LicenceState), r.ReadElementString("State")), LicenceState)
                m_LastAccess = [Date].FromBinary(Long.Parse(r.ReadElementString("LastAccess")))

                ' From version 3 on, Number sits between LastAccess and Name, so this read has to
                ' stay at this point in the sequence.
                If Version >= 3 Then m_Number = Integer.Parse(r.ReadElementString("Number"))

                m_Name = r.ReadElementString("Name")
                m_Company = r.ReadElementString("Company")
                m_Address = r.ReadElementString("Address")
                m_Email = r.ReadElementString("Email")
                m_Phone = r.ReadElementString("Phone")
                m_DemoDays = Integer.Parse(r.ReadElementString("DemoDays"))

                If Version >= 1 Then
                    m_RegisterServerAddress = r.ReadElementString("RegisterServerAddress")
                    m_RegisterEmail = r.ReadElementString("RegisterEmail")
                    m_RegisterFax = r.ReadElementString("RegisterFax")
                    m_RegisterMail = r.ReadElementString("RegisterMail")
                Else
                    m_RegisterServerAddress = r.ReadElementString("ServerAddress")
                End If
                m_CanChangeServerAddress = Boolean.Parse(r.ReadElementString("CanChangeServerAddress"))

                If Version >= 5 Then
                    m_Runs = Long.Parse(r.ReadElementString("Runs"))
                    m_TotalRuns = Long.Parse(r.ReadElementString("TotalRuns"))
                Else
                    'Set as 'No runs' limitation 
                    m_Runs = 0
                    m_TotalRuns = -1
                End If

                If Version >= 2 Then
                    m_ServerType = CType([Enum].Parse(GetType(ServerTypes), r.ReadElementString("ServerType")), ServerTypes)
                Else
                    ' The old CanUseLicenceServer element is read only to move past it; such
                    ' records are treated as direct-only.
                    r.ReadElementString("CanUseLicenceServer")
                    m_ServerType = ServerTypes.Direct
                End If

                If Version >= 3 Then
                    m_Intermediate = Boolean.Parse(r.ReadElementString("Intermediate"))
                Else
                    m_Intermediate = False
                End If

                If Version >= 4 Then
                    m_InterServerAddress = r.ReadElementString("InterServerAddress")
                    m_InterServerPort = Integer.Parse(r.ReadElementString("InterServerPort"))
                    m_InterServerExpire = [Date].FromBinary(Long.Parse(r.ReadElementString("InterServerExpire")))
                    m_InterServerPublic = r.ReadElementString("InterServerPublic")
                Else
                    ' Version 3 and older records stored the server address under
                    ' LicenceServerAddress, and they get the default port and no cached key.
                    m_InterServerAddress = r.ReadElementString("LicenceServerAddress")
                    m_InterServerPort = 8080
                    m_InterServerExpire = Date.MinValue
                    m_InterServerPublic = ""
                End If

                m_PublicKey = r.ReadElementString("PublicKey")
            End Sub
        End Class
    End Class
End Namespace
