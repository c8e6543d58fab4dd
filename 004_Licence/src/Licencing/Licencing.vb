Imports System
Imports System.Security.Cryptography

Imports Licence.ServiceReference1

Namespace Licencing

#Region "Constantes"
    ''' <summary>
    ''' Indique le niveau d'identificaiton du licencié.
    ''' </summary>
    ''' <remarks>La valeur IdentificationLevel.Machine est affectée automatiquement lors de la demande de licence</remarks>
    Public Enum IdentificationLevel
        ''' <summary>Identification par nom d'utilisateur</summary>
        User
        ''' <summary>Identification par nom de machine</summary>
        Machine
    End Enum

    ''' <summary>
    ''' These are plain sequential values, not flags: Intermediate 0, Direct 1, Both 2. Intermediate
    ''' Or Direct gives Direct, not Both, so Both must be tested for directly.
    ''' </summary>
    Public Enum ServerTypes
        Intermediate
        Direct
        Both
    End Enum

    ''' <summary>
    ''' Unknown is 0, so a LicenceState field that is never assigned reads as Unknown. Values follow
    ''' declaration order (Unknown 0 to NeedProvision 7), so inserting a member shifts any state
    ''' stored as a number.
    ''' </summary>
    Public Enum LicenceState
        ''' <summary>La licence n'a pas encore étée vérifiée</summary>
        Unknown
        ''' <summary>La licence n'a pas encore étée demandée</summary>
        Demo
        ''' <summary>La période de démonstration a expirée</summary>
        DemoExpired
        ''' <summary>En attente de reception de la licence</summary>
        WaitResponse
        ''' <summary>Le délai d'attente d'une licence a expiré</summary>
        WaitResponseExpired
        ''' <summary>La licence est valide</summary>
        Granted
        ''' <summary>La licence est arrivée à expiration</summary>
        Expired
        ''' <summary>
        ''' Le logiciel doit être provisionné.
        ''' </summary>
        NeedProvision
    End Enum

#End Region

End Namespace
