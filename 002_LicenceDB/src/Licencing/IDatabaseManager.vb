Namespace Licencing
''' <summary>
''' Contract for a licence store: authentication, one saved safe string, appended provision entries,
''' and separate safe and provision breach flags to check and clear.
''' </summary>
Public Interface IDatabaseManager

    Function Authenticate(ByVal username As String, ByVal password As String) As Boolean

    Sub SaveSafe(ByVal input As String)
    Function LoadSafe() As String

    Sub AddProv(ByVal input As String)
    Function LoadProv() As String
    Sub ClearProv()

    Sub ClearProvBreach()
    Function CheckProvBreach() As Boolean

    Function CheckBreach() As Boolean
    Sub ClearBreach()

End Interface
End Namespace
