Option Compare Text

Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports WeltaVex.Objects

''' <summary>
''' Base of the replacer helpers. Subclasses release their references by overriding DisposeManaged
''' and calling the base.
''' </summary>
Public Class Replacer : Implements IDisposable
    Private disposedValue As Boolean

    ' IDisposable
    Protected Overridable Sub DisposeManaged()
    End Sub

    Protected Overridable Sub DisposeUnmanaged()
    End Sub

    ''' <summary>
    ''' Only the first call does work. Managed cleanup runs only when disposing is True, while
    ''' unmanaged cleanup runs either way.
    ''' </summary>
    Protected Overridable Overloads Sub Dispose(ByVal disposing As Boolean)
        If Not Me.disposedValue Then
            If disposing Then
                ' Dispose managed resources.
                DisposeManaged()
            End If

            DisposeUnmanaged()
        End If
        Me.disposedValue = True
    End Sub

#Region " IDisposable Support "
    ' Do not change or add Overridable to these methods.
    ' Put cleanup code in Dispose(ByVal disposing As Boolean) above.
    Public Overloads Sub Dispose() Implements IDisposable.Dispose
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub
#End Region

    Public Sub New()
        disposedValue = False
    End Sub

End Class
