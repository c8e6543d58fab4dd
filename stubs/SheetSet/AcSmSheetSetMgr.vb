' Stands in for the host's sheet-set manager and sheet-set database (the COM server behind
' ACSMCOMPONENTS19Lib.AcSmSheetSetMgr). A sheet set is kept in its .dst file as plain XML: written
' when the database is created and when UnlockDb commits.

Namespace Global.ACSMCOMPONENTS19Lib

Friend Class AcSmSheetSetMgrClass
    Implements AcSmSheetSetMgr

    Private ReadOnly m_Open As New Dictionary(Of String, AcSmDatabaseClass)

    Public Function CreateDatabase(ByVal fileName As String, ByVal templateFileName As String, ByVal alwaysCreate As Boolean) As AcSmDatabase Implements IAcSmSheetSetMgr.CreateDatabase
        Dim db As New AcSmDatabaseClass(fileName)
        db.Save()
        m_Open(System.IO.Path.GetFullPath(fileName)) = db
        Return db
    End Function

    ''' <summary>
    ''' A database already open in this manager is returned as it is, with its lock and its changes.
    ''' </summary>
    Public Function OpenDatabase(ByVal fileName As String, ByVal failIfAlreadyOpen As Boolean) As AcSmDatabase Implements IAcSmSheetSetMgr.OpenDatabase
        Dim key As String = System.IO.Path.GetFullPath(fileName)
        Dim db As AcSmDatabaseClass = Nothing
        If Not m_Open.TryGetValue(key, db) Then
            db = AcSmDatabaseClass.Load(fileName)
            m_Open(key) = db
        End If
        Return db
    End Function

    Public Sub Close(ByVal database As AcSmDatabase) Implements IAcSmSheetSetMgr.Close
        m_Open.Remove(System.IO.Path.GetFullPath(CType(database, AcSmDatabaseClass).FileName))
    End Sub
End Class

Friend Class AcSmDatabaseClass
    Implements AcSmDatabase

    Friend ReadOnly FileName As String
    Private m_NextHandle As Integer = 1
    Private m_Locked As Boolean
    Private ReadOnly m_SheetSet As AcSmSheetSetClass

    Friend Sub New(ByVal fileName As String)
        Me.FileName = fileName
        m_SheetSet = New AcSmSheetSetClass(Me)
        m_SheetSet.Name = System.IO.Path.GetFileNameWithoutExtension(fileName)
    End Sub

    Friend Function NewHandle() As String
        m_NextHandle += 1
        Return (m_NextHandle - 1).ToString("X")
    End Function

    Public Function GetLockStatus() As AcSmLockStatus Implements IAcSmDatabase.GetLockStatus
        Return If(m_Locked, AcSmLockStatus.AcSmLockStatus_Locked_Local, AcSmLockStatus.AcSmLockStatus_UnLocked)
    End Function

    Public Sub LockDb(ByVal lockingObject As Object) Implements IAcSmDatabase.LockDb
        m_Locked = True
    End Sub

    Public Sub UnlockDb(ByVal lockingObject As Object, ByVal commit As Boolean) Implements IAcSmDatabase.UnlockDb
        m_Locked = False
        If commit Then Save()
    End Sub

    Public Function GetSheetSet() As AcSmSheetSet Implements IAcSmDatabase.GetSheetSet
        Return m_SheetSet
    End Function

    Friend Sub Save()
        Dim doc As New System.Xml.XmlDocument
        doc.AppendChild(m_SheetSet.Write(doc))
        doc.DocumentElement.SetAttribute("next", m_NextHandle.ToString())
        doc.Save(FileName)
    End Sub

    Friend Shared Function Load(ByVal fileName As String) As AcSmDatabaseClass
        Dim doc As New System.Xml.XmlDocument
        ' Through a stream, so that the name is taken as a file path just as Save takes it.
        Using stream As System.IO.Stream = System.IO.File.OpenRead(fileName)
            doc.Load(stream)
        End Using
        Dim db As New AcSmDatabaseClass(fileName)
        db.m_SheetSet.Read(doc.DocumentElement)
        db.m_NextHandle = CInt(doc.DocumentElement.GetAttribute("next"))
        Return db
    End Function
End Class

End Namespace
