''' <summary>
''' Declares the SendForm class, whose body as written holds no members.
''' </summary>
Public Class SendForm

End Class
