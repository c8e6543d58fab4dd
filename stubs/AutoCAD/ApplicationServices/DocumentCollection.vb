' Stand-in for the host's collection of open drawings (ApplicationServices.DocumentCollection),
' its events, and DocumentCollectionExtension.Open.

Namespace ApplicationServices

    Public NotInheritable Class DocumentCollection
        Implements IEnumerable

        Private ReadOnly m_Documents As New List(Of Document)
        Private m_Active As Document
        Private m_NewCount As Integer

        Public Event DocumentCreated As DocumentCollectionEventHandler
        Public Event DocumentToBeDestroyed As DocumentCollectionEventHandler
        Public Event DocumentLockModeChanged As DocumentLockModeChangedEventHandler

        Friend Sub New()
        End Sub

        Public Property MdiActiveDocument As Document
            Get
                Return m_Active
            End Get
            Set(value As Document)
                If Not m_Documents.Contains(value) Then Throw New ArgumentException("The document is not open")
                m_Active = value
            End Set
        End Property

        Public ReadOnly Property Count As Integer
            Get
                Return m_Documents.Count
            End Get
        End Property

        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return m_Documents.ToList().GetEnumerator()
        End Function

        ''' <summary>
        ''' A new drawing, named Drawing1.dwg, Drawing2.dwg..., read from the host's template
        ''' default.dwt beside acad.exe (written as an empty drawing when it is missing).
        ''' </summary>
        Friend Function AddNew() As Document
            ' The host's DocumentCollection.Add takes the template to start from as an argument;
            ' this stub always reads default.dwt beside the running program, and code outside the
            ' assembly cannot call it.
            Dim template As String = IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "default.dwt")
            If Not IO.File.Exists(template) Then
                Using blank As New DatabaseServices.Database(True, True)
                    blank.SaveAs(template, DatabaseServices.DwgVersion.AC1027)
                End Using
            End If
            Dim db As New DatabaseServices.Database(False, True)
            db.ReadDwgFile(template, IO.FileShare.Read, True, "")
            m_NewCount += 1
            Return Add(New Document(db, "Drawing" & m_NewCount & ".dwg", False))
        End Function

        ''' <summary>
        ''' Opens a drawing file of the stand-in's format as the active document. A file already
        ''' open for writing is not read again: that document is made active and returned.
        ''' </summary>
        Friend Function OpenFile(fileName As String, forReadOnly As Boolean) As Document
            Dim path As String = IO.Path.GetFullPath(fileName)
            Dim open As Document = m_Documents.FirstOrDefault(Function(d) Not d.IsReadOnly AndAlso d.Name = path)
            If Not forReadOnly AndAlso open IsNot Nothing Then
                m_Active = open
                Return open
            End If
            Dim db As New DatabaseServices.Database(False, True)
            db.ReadDwgFile(path, If(forReadOnly, IO.FileShare.Read, IO.FileShare.ReadWrite), True, "")
            Return Add(New Document(db, path, forReadOnly))
        End Function

        Private Function Add(doc As Document) As Document
            m_Documents.Add(doc)
            m_Active = doc
            RaiseEvent DocumentCreated(Me, New DocumentCollectionEventArgs(doc))
            Return doc
        End Function

        Friend Sub Close(doc As Document)
            RaiseEvent DocumentToBeDestroyed(Me, New DocumentCollectionEventArgs(doc))
            m_Documents.Remove(doc)
            If m_Active Is doc Then m_Active = m_Documents.LastOrDefault()
            doc.Database.Dispose()
            doc.Dispose()
        End Sub

        ''' <summary>Raised before a command gets the document; False when a handler vetoed.</summary>
        Friend Function OnLockModeChanged(doc As Document, globalCommandName As String) As Boolean
            Dim e As New DocumentLockModeChangedEventArgs(doc, globalCommandName)
            RaiseEvent DocumentLockModeChanged(Me, e)
            Return Not e.IsVetoed
        End Function

    End Class

    Public Module DocumentCollectionExtension
        <Global.System.Runtime.CompilerServices.Extension>
        Public Function Open(documents As DocumentCollection, fileName As String, forReadOnly As Boolean) As Document
            Return documents.OpenFile(fileName, forReadOnly)
        End Function
    End Module

    Public Class DocumentCollectionEventArgs
        Inherits EventArgs

        Public ReadOnly Property Document As Document

        Friend Sub New(document As Document)
            Me.Document = document
        End Sub
    End Class

    Public Class DocumentLockModeChangedEventArgs
        Inherits EventArgs

        Public ReadOnly Property Document As Document
        Public ReadOnly Property GlobalCommandName As String
        Friend IsVetoed As Boolean

        Friend Sub New(document As Document, globalCommandName As String)
            Me.Document = document
            Me.GlobalCommandName = globalCommandName
        End Sub

        Public Sub Veto()
            IsVetoed = True
        End Sub
    End Class

    ''' <summary>Not raised by the stand-in (documents close without asking).</summary>
    Public Class DocumentBeginCloseEventArgs
        Inherits EventArgs
    End Class

    Public Delegate Sub DocumentCollectionEventHandler(sender As Object, e As DocumentCollectionEventArgs)
    Public Delegate Sub DocumentLockModeChangedEventHandler(sender As Object, e As DocumentLockModeChangedEventArgs)

End Namespace
