Imports WeltaVex.Drawing

''' <summary>
''' Data holder only: nothing here checks that Type, TypeId, Direction and ConnectionId fit
''' together, or that ConnectionId exists on the chosen fitting.
''' </summary>
Public Class EquipmentAttachment

    Public Enum FittingDirection
        Up
        Left
        Down
        Right
    End Enum

    ''' <summary>
    ''' Default példány típusa (metódushoz haszáljuk leginkább, értékek: AirValve, CleanOut, SewerTrap, GarbageTrap, T2(kétsíkostraptra))
    ''' </summary>
    Public Property Type As System.Type

    ''' <summary>
    ''' Ha a Typeid beallitva es a Type uresen van hagyva, a tipust onnan szedi klonkeppen fal betori eseten
    ''' </summary>
    Public Property TypeId As String

    ''' <summary>
    ''' Irany amerre csatlakoztatni fogom.
    ''' Ha fel van szerelve a T2-re eloszor fal felé kell, azert ezzel gondoskodunk mindkét sikon a megfelelo parameterezesrol
    ''' </summary>
    Public Property Direction As FittingDirection

    ''' <summary>
    ''' A kiválasztott T2-ön melyik csatlakozásra kell felmenni
    ''' </summary>
    Public Property ConnectionId As Integer
End Class
