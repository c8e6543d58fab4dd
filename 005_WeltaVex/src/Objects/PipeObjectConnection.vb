Namespace Objects

    ''' <summary>
    ''' How a fitting's end joins a pipe; the values are ids of the connectivity table (male and
    ''' female thread), which Fitting.CreateBTRConnections draws as the male or female joint symbol.
    ''' </summary>
    Public NotInheritable Class PipeObjectConnection

        Public Enum PipeObjectConnectionType
            _female = 3
            _male = 4
        End Enum

        Private Sub New()
        End Sub

    End Class

End Namespace
