Option Compare Text

Imports Autodesk.AutoCAD.DatabaseServices

Namespace Document
Partial Public NotInheritable Class DocumentManager

    Partial Private Class DocumentModificationHandler

        ''' <summary>
        ''' Passes an erase of an object of the drawing to the wrapper cache (the object's wrapper
        ''' runs OnErase and leaves the cache), and an unerase as a modification of it.
        ''' </summary>
        Private Sub OnDatabaseErased(ByVal sender As Object, ByVal e As ObjectErasedEventArgs)
            If e.Erased Then
                Dim deletion As OnDeletion = AddressOf Objects.WrapperCache.Instance.DatabaseDeletion
                deletion(e.DBObject.ObjectId, m_Document)
            Else
                Dim modification As OnModification = AddressOf Objects.WrapperCache.Instance.DatabaseModification
                modification(e.DBObject.ObjectId, m_Document)
            End If
        End Sub

    End Class

End Class
End Namespace
