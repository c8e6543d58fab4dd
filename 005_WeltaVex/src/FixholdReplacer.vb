' Holds a fixhold wrapper with its floor handle, its object handle and the DocumentReplacer that
' maps the handle to a document. Unlike the room and roof replacers, the constructor does not
' correct the object against its document.
Option Compare Text

Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports WeltaVex.Objects

Public Class FixholdReplacer : Inherits Replacer
    Public ReadOnly FloorHandle As String
    Public ReadOnly Handle As String
    Private dr As DocumentReplacer
    Private m_Fixhold As Objects.FixHold

    Public Sub New(floor_handle As String, p_handle As String, f As Objects.FixHold, doc As DocumentReplacer)
        MyBase.New()
        m_Fixhold = f
        Me.Handle = p_handle
        Me.FloorHandle = floor_handle
        dr = doc
    End Sub

    Public ReadOnly Property Fixhold As Objects.FixHold
        Get
            Return m_Fixhold
        End Get
    End Property

    Public ReadOnly Property Doc As Autodesk.AutoCAD.ApplicationServices.Document
        Get
            ' The document is looked up on every access, so it cannot be read after disposal, when
            ' dr is Nothing.
            Return dr.getDocument(Me.Handle)
        End Get
    End Property

    Protected Overrides Sub DisposeManaged()
        MyBase.DisposeManaged()
        dr = Nothing
        m_Fixhold = Nothing
    End Sub
End Class
