' Keeps a room wrapper together with its floor handle, its object handle and the DocumentReplacer
' used to reach its document. The room is corrected against that document as soon as the replacer
' is built.
Option Compare Text

Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports WeltaVex.Objects

Public Class RoomReplacer : Inherits Replacer
    Public ReadOnly FloorHandle As String
    Public ReadOnly Handle As String
    Private dr As DocumentReplacer
    Private m_Room As Room

    Public Sub New(floor_handle As String, p_handle As String, r As Room, doc As DocumentReplacer)
        MyBase.New()
        m_Room = r
        Me.Handle = p_handle
        Me.FloorHandle = floor_handle
        dr = doc
        ' Runs after dr is set, because the document passed to Correct is resolved through dr from
        ' Handle.
        m_Room.Correct(dr.getDocument(Me.Handle))
    End Sub

    Public ReadOnly Property Room As Room
        Get
            Return m_Room
        End Get
    End Property

    Public ReadOnly Property Doc As Autodesk.AutoCAD.ApplicationServices.Document
        Get
            ' Looked up through dr on every read, so it stops working once disposal has set dr to
            ' Nothing.
            Return dr.getDocument(Me.Handle)
        End Get
    End Property

    Protected Overrides Sub DisposeManaged()
        MyBase.DisposeManaged()
        dr = Nothing
        m_Room = Nothing
    End Sub
End Class
