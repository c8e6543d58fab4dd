''' <summary>
''' Holds Hungarian interface text as compile-time constants, grouped in nested classes so each
''' form's labels, titles and messages are reached by qualified name, such as
''' ObjectsLocal.EndPointPDFormLocal.Title.
''' </summary>
Public Class ObjectsLocal
    Public Class PCEPPDFormLocal
        Public Const Title As String = "Közműcsatlakozás beállítások"
        Public Const SystemLabel As String = "Rendszer"
        Public Const ConnectivityLabel As String = "Kapcsolhatóság"
        Public Const DiameterLabel As String = "Átmérő"
        ''' <summary>
        ''' These three messages say that the system, connectivity and diameter must each be given a
        ''' value.
        ''' </summary>
        Public Const EmptySystem As String = "A rendszernek értéket kell adni!"
        Public Const EmptyConnectivity As String = "A kapcsolatnak értéket kell adni!"
        Public Const EmptyDiameter As String = "Az átmérőnek értéket kell adni!"
    End Class
    Public Class EndPointPDFormLocal
        Public Const Title As String = "Végpont"
        Public Const Equivalence As String = "Csapoló egyenérték"
    End Class
    Public Class PublicConnectionPDFormLocal
        Public Const Title As String = "Közműcsatlakozás"
        ''' <summary>
        ''' The unit, bar, is part of the label text itself.
        ''' </summary>
        Public Const PressureLabel As String = "Nyomás [bar]"
    End Class
End Class
