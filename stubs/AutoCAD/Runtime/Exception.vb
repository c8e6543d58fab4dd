' Stand-in for the CAD host's exception (Autodesk.AutoCAD.Runtime.Exception and ErrorStatus): the
' error the host's API throws, carrying the status that says what went wrong.
Namespace Runtime

    Public Enum ErrorStatus
        NotApplicable
        InvalidInput
        KeyNotFound
        DuplicateKey
        NullObjectId
        WasErased
        FileNotFound
    End Enum

    Public Class Exception
        Inherits System.Exception

        Private ReadOnly m_ErrorStatus As ErrorStatus

        Public Sub New(ByVal errorStatus As ErrorStatus)
            Me.New(errorStatus, errorStatus.ToString())
        End Sub

        Public Sub New(ByVal errorStatus As ErrorStatus, ByVal message As String)
            MyBase.New(message)
            m_ErrorStatus = errorStatus
        End Sub

        Public ReadOnly Property ErrorStatus() As ErrorStatus
            Get
                Return m_ErrorStatus
            End Get
        End Property

    End Class

End Namespace
