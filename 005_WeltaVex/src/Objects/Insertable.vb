' Declares three read-only properties an object exposes about insertion into a pipe.
Namespace Objects
    Public Interface Insertable
        ReadOnly Property CanInsertToPipe As Boolean
        ReadOnly Property InsertToPipeConnection As Integer
        ReadOnly Property InsertToPipeSymmetric As Boolean
    End Interface
End Namespace
