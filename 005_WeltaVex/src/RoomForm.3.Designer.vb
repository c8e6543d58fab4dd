Partial Public Class RoomForm
    Inherits System.Windows.Forms.Form

End Class
