' Measures a ceiling field as the area of the first Polyline found in the block definition behind
' the field's BlockReference. The result is 0 when the handle does not give a block reference or
' the block holds no polyline.
Option Compare Text

Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.Autocad.ApplicationServices
Imports WeltaVex.Objects
Public Class WetCeilingField
    Inherits WetField

    Public Sub New(ByVal handle As Handle)
        MyBase.New(handle)
    End Sub


    <WrapperProperty( _
        Store:=False, _
        Visible:=False)> _
    Default Public Overrides ReadOnly Property Area(ByVal doc As Autodesk.AutoCAD.ApplicationServices.Document) As Double
        Get
            ' The cache stays open while block entities are read through its transaction. The
            ' Finally block closes it on every exit, including both Exit Property paths.
            Objects.WrapperCache.Instance.StartCache(doc)
            Try
                Dim trans As Transaction = Objects.WrapperCache.Instance.GetTransaction(doc)
                Dim Field As Autodesk.AutoCAD.DatabaseServices.BlockReference
                Field = TryCast(Objects.WrapperCache.Instance.GetDBObject(doc, Me.m_Handle), Autodesk.AutoCAD.DatabaseServices.BlockReference)
                If Field Is Nothing Then
                    Area = 0
                    Exit Property
                End If
                Dim btr As BlockTableRecord
                btr = trans.GetObject(Field.BlockTableRecord, OpenMode.ForRead)
                ' Entities are visited in block-record order, and the first Polyline wins. For
                ' example, if the block holds a line and then a closed 2×3 rectangle polyline, the
                ' area is 6.
                For Each objId As ObjectId In btr
                    Dim pl As Autodesk.AutoCAD.DatabaseServices.Polyline
                    pl = TryCast(trans.GetObject(objId, OpenMode.ForRead), Autodesk.AutoCAD.DatabaseServices.Polyline)
                    If Not pl Is Nothing Then

                        Area = pl.Area
                        Exit Property


                    End If
                Next
                Area = 0
            Finally
                Objects.WrapperCache.Instance.EndCache(doc)
            End Try

        End Get
    End Property

    <WrapperProperty( _
        Category:="Geometria", _
        Name:="Terület", _
        Description:="Terület", _
        Store:=False)> _
    Public ReadOnly Property CurrentDrawingArea() As Double
        Get
            ' Measured in whichever document DrawingManager currently reports.
            CurrentDrawingArea = Area(Drawing.DrawingManager.Instance.Document)
        End Get
    End Property
End Class
