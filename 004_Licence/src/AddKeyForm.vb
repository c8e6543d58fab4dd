''' <summary>
''' Declares the AddKeyForm class, whose body as written holds no members.
''' </summary>
Public Class AddKeyForm

End Class
