' Holds a roof wrapper with its floor handle, its object handle and the DocumentReplacer that maps
' the handle to a document. The roof is corrected once on construction, and disposing only drops
' the references.
Option Compare Text

Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports WeltaVex.Objects

Public Class RoofReplacer : Inherits Replacer
    Public ReadOnly FloorHandle As String
    Public ReadOnly Handle As String
    Private dr As DocumentReplacer
    Private m_Roof As Roof

    Public Sub New(floor_handle As String, p_handle As String, r As Roof, doc As DocumentReplacer)
        MyBase.New()
        m_Roof = r
        Me.Handle = p_handle
        Me.FloorHandle = floor_handle
        dr = doc
        ' dr is assigned first because Correct receives the document resolved through it from the
        ' handle.
        m_Roof.Correct(dr.getDocument(Me.Handle))
    End Sub

    Public ReadOnly Property Roof As Roof
        Get
            Return m_Roof
        End Get
    End Property

    Public ReadOnly Property Doc As Autodesk.AutoCAD.ApplicationServices.Document
        Get
            ' Resolved again on each access rather than cached, so the result follows whatever dr
            ' currently maps the handle to.
            Return dr.getDocument(Me.Handle)
        End Get
    End Property

    Protected Overrides Sub DisposeManaged()
        MyBase.DisposeManaged()
        dr = Nothing
        m_Roof = Nothing
    End Sub

End Class
