Namespace Licencing

    ''' <summary>The record store refused the database user (its name is the message).</summary>
    Public Class DatabaseConnectionException
        Inherits Exception

        Public Sub New(user As String)
            MyBase.New(user)
        End Sub
    End Class

    ''' <summary>The licence server could not be reached or failed.</summary>
    Public Class NoConnectionException
        Inherits Exception
    End Class

    ''' <summary>The intermediate server's reply was not signed with the public key.</summary>
    Public Class FakeIntermediateException
        Inherits Exception
    End Class

End Namespace
