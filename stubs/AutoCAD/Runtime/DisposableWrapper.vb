' Stand-in for the CAD host's base of its wrapped objects (Autodesk.AutoCAD.Runtime.DisposableWrapper):
' documents, database objects and transactions are disposed through it; two wrappers are equal when
' they are the same object.
Namespace Runtime

    Public Class DisposableWrapper
        Inherits MarshalByRefObject
        Implements IDisposable

        Private m_IsDisposed As Boolean

        Public ReadOnly Property IsDisposed() As Boolean
            Get
                Return m_IsDisposed
            End Get
        End Property

        Public Sub Dispose() Implements IDisposable.Dispose
            If m_IsDisposed Then Return
            m_IsDisposed = True
            Dispose(True)
        End Sub

        ''' <summary>
        ''' Called once, on the first Dispose, for a derived class to let go of what it holds.
        ''' </summary>
        Protected Overridable Sub Dispose(ByVal disposing As Boolean)
        End Sub

        Public Shared Operator =(ByVal a As DisposableWrapper, ByVal b As DisposableWrapper) As Boolean
            Return a Is b
        End Operator

        Public Shared Operator <>(ByVal a As DisposableWrapper, ByVal b As DisposableWrapper) As Boolean
            Return a IsNot b
        End Operator

    End Class

End Namespace
