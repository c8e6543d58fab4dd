' Lets friend code set a named value on an object.
Namespace Objects
Friend Interface IBackDoorUpdateable
    Sub SetValue(ByVal name As String, ByVal value As Object)
End Interface
End Namespace
