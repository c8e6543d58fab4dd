Namespace Objects

    ''' <summary>
    ''' How a fitting's end joins a pipe; the values are ids of the connectivity table, which
    ''' Fitting.CreateBTRConnections draws as the male or female joint symbol.
    ''' </summary>
    Public NotInheritable Class PipeObjectConnection

        Public Enum PipeObjectConnectionType
            _male = 1
            _female = 2
        End Enum

        Private Sub New()
        End Sub

    End Class

End Namespace
