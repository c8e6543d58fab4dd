' Exposes the licence store to clients as a COM+ serviced component, with one login per instance.
' Authenticate stores the user name and password in the instance fields, and every instance method
' that touches data refuses to run until they are set. Log entries go through Database.ProvHandler
' and the encrypted record through Database.SafeHandler, with Security bracketing writes in begin
' and end calls and deriving the key from the stored password. User creation, lookup and listing
' are shared methods and need no login.
Imports System.Security.Cryptography

Namespace Licencing

Public Class DatabaseManager
    Inherits System.EnterpriseServices.ServicedComponent
    Implements IDatabaseManager

    ''' <summary>
    ''' Set only after Security.Authenticate succeeds; Nothing means not logged in, and pass is kept
    ''' to derive the key for LoadSafe and SaveSafe.
    ''' </summary>
    Dim user As String = Nothing
    Dim pass As String = Nothing

    Public Function Authenticate(ByVal username As String, ByVal password As String) As Boolean Implements IDatabaseManager.Authenticate
        Try
            If Security.Authenticate(username, password) Then
                user = username
                pass = password
                ' Both checks run after the credentials are stored; an exception from either is
                ' caught and reported as False.
                Security.CheckProv(username)
                Security.CheckSafe(username)
                Return True
            End If
            Return False
        Catch
            Return False
        End Try
    End Function

    Public Sub AddProv(ByVal input As String) Implements IDatabaseManager.AddProv
        If user Is Nothing Then
            Throw New Exception(My.Resources.Resource.NotLogin)
        End If
        ' The append and RehashLast run between BeginWriteProv and EndWriteProv, in that order.
        Security.BeginWriteProv(user)
        Database.ProvHandler.Write(user, input)
        Security.RehashLast(user)
        Security.EndWriteProv(user)
    End Sub

    Public Sub ClearProv() Implements IDatabaseManager.ClearProv
        If user Is Nothing Then
            Throw New Exception(My.Resources.Resource.NotLogin)
        End If
        Security.BeginDeleteProv(user)
        ' Leaves the user with a single empty log file, then rehashes as after a write.
        Database.ProvHandler.Delete(user)
        Security.RehashLast(user)
        Security.EndDeleteProv(user)
    End Sub

    Public Function LoadProv() As String Implements IDatabaseManager.LoadProv
        If user Is Nothing Then
            Throw New Exception(My.Resources.Resource.NotLogin)
        End If
        Return (Database.ProvHandler.Read(user))
    End Function

    Public Function LoadSafe() As String Implements IDatabaseManager.LoadSafe
        If user Is Nothing Then
            Throw New Exception(My.Resources.Resource.NotLogin)
        End If
        ' Decodes the oldest mirror copy with the key from the logged-in password, the same key
        ' SaveSafe uses to encode.
        Return (Security.Decode(Database.SafeHandler.Read(user), Security.KeyHash(pass)))
    End Function

    Public Sub SaveSafe(ByVal input As String) Implements IDatabaseManager.SaveSafe
        If user Is Nothing Then
            Throw New Exception(My.Resources.Resource.NotLogin)
        End If
        Security.BeginWriteSafe(user)
        Database.SafeHandler.Write(user, Security.Encode(input, Security.KeyHash(pass)))
        Security.EndWriteSafe(user)
    End Sub

    Public Function CheckProvBreach() As Boolean Implements IDatabaseManager.CheckProvBreach
        If user Is Nothing Then
            Throw New Exception(My.Resources.Resource.NotLogin)
        End If
        ' Reports a breach when CheckProv fails or the stored flag is set; the If expression
        ' simply yields that condition.
        Return (If(Not Security.CheckProv(user) OrElse Security.GetProvBreach(user), True, False))
    End Function

    Public Sub ClearProvBreach() Implements IDatabaseManager.ClearProvBreach
        If user Is Nothing Then
            Throw New Exception(My.Resources.Resource.NotLogin)
        End If
        ' Clears only the stored flag; a failing CheckProv still makes CheckProvBreach return
        ' True.
        Security.SetProvBreach(user, False)
    End Sub

    Public Function CheckBreach() As Boolean Implements IDatabaseManager.CheckBreach
        If user Is Nothing Then
            Throw New Exception(My.Resources.Resource.NotLogin)
        End If
        Return (If(Not Security.CheckSafe(user) OrElse Security.GetBreach(user), True, False))
    End Function

    Public Sub ClearBreach() Implements IDatabaseManager.ClearBreach
        If user Is Nothing Then
            Throw New Exception(My.Resources.Resource.NotLogin)
        End If
        Security.SetBreach(user, False)
    End Sub

    Public Shared Sub CreateUser(ByVal username As String, ByVal password As String)
        ' Passes whether the user already exists as the third argument.
        Security.CreateUser(username, password, Security.HadUser(username))
    End Sub

    Public Shared Function CheckUser(ByVal username As String)
        Return Security.HadUser(username)
    End Function

    Public Shared Function Enumerate() As String()
        Return Security.Enumerate()
    End Function

End Class

End Namespace
