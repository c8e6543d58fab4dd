''' <summary>
''' Declares the SendingProvision class, whose body as written holds no members.
''' </summary>
Public Class SendingProvision

End Class
