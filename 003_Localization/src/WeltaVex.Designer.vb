Public Class WeltaVex
    ''' <summary>
    ''' WeltaVex.*.vb exception üzenetei
    ''' </summary>
    Public Class EditorLocal
        Public Const EntitySelect As String = "Válasszon elemet"
        Public Const InsertionPointSelect As String = "Válasszon beillesztési pontot!"
        Public Const InsertionDirectionSelect As String = "Válasszon beillesztési irányt!"
        Public Const FamilySelect As String = "Válasszon családot!"
        Public Const RoofDrainSelect As String = "Válasszon egy tetőösszefolyót"
        Public Const SelectedIsNotARoofDrain As String = "A kiválasztott elem nem tetőösszefolyó!"
        Public Const RoofDrainHasRoof As String = "A tetőösszefolyóhoz már tartozik tető!"
        Public Const RoofSelect As String = "Válasszon egy tetőt"
        Public Const SelectedIsNotARoof As String = "A kiválasztott elem nem tető!"
        Public Const RoomSelect As String = "Válasszon egy helyiséget"
        Public Const SelectedIsNotARoom As String = "A kiválasztott elem nem helyiség!"
        Public Const FHManifoldSelect As String = "Válasszon egy padlófűtési osztógyűjtőt"
        Public Const SelectedIsNotAFHManifold As String = "A kiválasztott elem nem padlófűtési osztógyűjtő!"
        Public Const FloorHeatingSelect As String = "Válasszon padlófűtést"
        Public Const SelectedIsNotAFloorHeating As String = "A választott elem nem padlófűtés!"
        Public Const RadiatorSelect As String = "Válasszon radiátort!"
        Public Const SelectedIsNotARadiator As String = "A választott elem nem radiátor!"
        Public Const CUIFileNotFound As String = "CUI fájl nem található: {0}!"

        Public Const AppText As String = "PlanPipe alkalmazás"
        Public Const Copyright As String = "© ObleRix Kft 2008 - 2016" & vbCrLf & "www.oblerix.example"

        Public Const LicenseLimited As String = "Korlátozott licensz. Lejárat: {0}"
        Public Const LicenseUnlimited As String = "Korlátlan licensz."
        Public Const LicenseExpired As String = "Lejárt licensz!"
        Public Const LicenseError As String = "Licensz hiba!"
    End Class

    ''' <summary>
    ''' Licensz üzenetek
    ''' </summary>
    Public Class License
        Public Const LicenceNotValid As String = "A PlanPipe licence nem érvényes! Kérem regisztráljon!"
    End Class
End Class
