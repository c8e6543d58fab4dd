' Stand-in for the host's open drawing (ApplicationServices.Document) and its lock.

Namespace ApplicationServices

    Public NotInheritable Class Document
        Inherits Runtime.DisposableWrapper

        Private ReadOnly m_Database As DatabaseServices.Database
        Private ReadOnly m_Editor As EditorInput.Editor
        Private ReadOnly m_ReadOnly As Boolean
        Private m_Name As String
        Private m_Locks As Integer
        ''' <summary>The drawing as it was when opened or last saved, in the drawing file format.</summary>
        Private m_SavedImage As String

        Friend Sub New(database As DatabaseServices.Database, name As String, isReadOnly As Boolean)
            m_Database = database
            m_Name = name
            m_ReadOnly = isReadOnly
            m_Editor = New EditorInput.Editor(Me)
            MarkSaved()
        End Sub

        ''' <summary>Whether the drawing differs from when it was opened or last saved (DBMOD).</summary>
        Friend ReadOnly Property IsModified As Boolean
            Get
                Return Image() <> m_SavedImage
            End Get
        End Property

        Friend Sub MarkSaved()
            m_SavedImage = Image()
        End Sub

        Private Function Image() As String
            Dim tmp As String = IO.Path.GetTempFileName()
            Try
                DatabaseServices.DrawingFile.Save(m_Database, tmp)
                Return IO.File.ReadAllText(tmp)
            Finally
                IO.File.Delete(tmp)
            End Try
        End Function

        Public ReadOnly Property Database As DatabaseServices.Database
            Get
                Return m_Database
            End Get
        End Property

        Public ReadOnly Property Editor As EditorInput.Editor
            Get
                Return m_Editor
            End Get
        End Property

        ''' <summary>The drawing's file name (DrawingN.dwg for a new one).</summary>
        Public Property Name As String
            Get
                Return m_Name
            End Get
            Friend Set(value As String)
                m_Name = value
            End Set
        End Property

        Public ReadOnly Property IsReadOnly As Boolean
            Get
                Return m_ReadOnly
            End Get
        End Property

        Public ReadOnly Property TransactionManager As DatabaseServices.TransactionManager
            Get
                Return m_Database.TransactionManager
            End Get
        End Property

        ''' <summary>Whether a lock is held (by a command or by LockDocument).</summary>
        Friend ReadOnly Property IsLocked As Boolean
            Get
                Return m_Locks > 0
            End Get
        End Property

        Public Function LockDocument() As DocumentLock
            m_Locks += 1
            Return New DocumentLock(Me)
        End Function

        Friend Sub Unlock()
            m_Locks -= 1
        End Sub

        Public Sub CloseAndDiscard()
            Core.Application.DocumentManager.Close(Me)
        End Sub

        ''' <summary>Queues text for the command line; it runs when the current command has ended.</summary>
        Public Sub SendStringToExecute(command As String, activate As Boolean, wrapUpInactiveDoc As Boolean, echoCommand As Boolean)
            Host.CommandLine.Post(command)
        End Sub

    End Class

    Public NotInheritable Class DocumentLock
        Implements IDisposable

        Private m_Document As Document

        Friend Sub New(document As Document)
            m_Document = document
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            If m_Document Is Nothing Then Return
            m_Document.Unlock()
            m_Document = Nothing
        End Sub
    End Class

End Namespace
