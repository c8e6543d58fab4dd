' Wraps a pipe system with its floor and object handles and the DocumentReplacer that finds its
' document, and owns the connection replacer lists built around it. The pipe system is corrected
' against its document on construction. store writes changes back, and Reload re-reads the pipe
' system from the wrapper cache and re-points each connection. Disposal disposes every owned
' connection replacer before clearing the lists.
Option Compare Text

Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports WeltaVex.Objects
Imports WeltaVex.Objects.WrapperCache

Public Class PipeSystemReplacer : Inherits Replacer
    Public ReadOnly Handle As String
    Public ReadOnly FloorHandle As String
    Private dr As DocumentReplacer
    Private m_PipeSystem As PipeSystem
    Private m_Connections As List(Of ConnectionReplacer)
    Private m_OuterConnections As List(Of OuterConnectionReplacer)

    Public Sub New(floor_handle As String, p_handle As String, ps As PipeSystem, doc As DocumentReplacer)
        MyBase.New()
        m_PipeSystem = ps
        Me.Handle = p_handle
        Me.FloorHandle = floor_handle
        dr = doc
        ' dr must be assigned before this call, because Correct receives the document resolved
        ' through it.
        m_PipeSystem.Correct(dr.getDocument(Me.Handle))
        m_Connections = New List(Of ConnectionReplacer)
        m_OuterConnections = New List(Of OuterConnectionReplacer)
    End Sub

    Public Sub ReplacePipeSystem(ps As PipeSystem)
        m_PipeSystem = ps
    End Sub

    Public Sub store()
        PipeSystem.Modified(Me.Doc)
    End Sub

    Public Sub Reload()
        ' Looks up the pipe system by its own handle, then binds each connection to the entry at
        ' its old Index in the new object, so those indices must still exist there.
        m_PipeSystem = DirectCast(WrapperCache.Instance.Retrieve(Doc, PipeSystem.Handle, False), PipeSystem)
        For Each conn In Connections
            conn.Connection = PipeSystem(conn.Connection.Index)
        Next
    End Sub

    Public ReadOnly Property Connections As List(Of ConnectionReplacer)
        Get
            Return m_Connections
        End Get
    End Property

    Public ReadOnly Property OuterConnections As List(Of OuterConnectionReplacer)
        Get
            Return m_OuterConnections
        End Get
    End Property

    Public ReadOnly Property PipeSystem As PipeSystem
        Get
            Return m_PipeSystem
        End Get
    End Property

    Public ReadOnly Property Doc As Autodesk.AutoCAD.ApplicationServices.Document
        Get
            Return dr.getDocument(Me.Handle)
        End Get
    End Property

    Protected Overrides Sub DisposeManaged()
        MyBase.DisposeManaged()
        dr = Nothing
        m_PipeSystem = Nothing
        For Each r As Replacer In m_Connections
            r.Dispose()
        Next
        m_Connections.Clear()
        For Each r As Replacer In m_OuterConnections
            r.Dispose()
        Next
        m_OuterConnections.Clear()
    End Sub
End Class
