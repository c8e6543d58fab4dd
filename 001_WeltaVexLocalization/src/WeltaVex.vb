''' <summary>
''' Inside namespace WeltaVex.Localization the name WeltaVex binds to this class, so references to
''' the root namespace from here need Global.WeltaVex.
''' </summary>
Public Class WeltaVex
  ''' <summary>
  ''' Each Select prompt, for a roof drain, roof, room, manifold, floor heating or radiator, has a
  ''' matching SelectedIsNot message for when the picked entity is of another kind. RoofDrainHasRoof
  ''' covers a drain that is already attached.
  ''' </summary>
  Public Class EditorLocal
    Public Const EntitySelect As String = "Select an entity2"
    Public Const InsertionPointSelect As String = "Select insert point!"
    Public Const InsertionDirectionSelect As String = "Select insert direction!"
    Public Const FamilySelect As String = "Select a family!"
    Public Const RoofDrainSelect As String = "Select a Roofdrain"
    Public Const SelectedIsNotARoofDrain As String = "Selected entity is not a roofdrain!"
    Public Const RoofSelect As String = "Select a roof"
    Public Const SelectedIsNotARoof As String = "Selected entity is not a roof!"
    Public Const RoofDrainHasRoof As String = "Roofdrain already attached!"
    Public Const RoomSelect As String = "Select a room"
    Public Const SelectedIsNotARoom As String = "Selected entity is not a room!"
    Public Const FHManifoldSelect As String = "Select a manifold and collector for floor heating"
    Public Const SelectedIsNotAFHManifold As String = "Selected entity is not a manifold and collector for floor heating!"
    Public Const FloorHeatingSelect = "Select a floor heating!"
    Public Const SelectedIsNotAFloorHeating As String = "Selected entity is not a floor heating!"
    Public Const RadiatorSelect = "Select a radiator!"
    Public Const SelectedIsNotARadiator As String = "Selected entity is not a radiator!"
    ''' <summary>
    ''' String.Format(CUIFileNotFound, path) inserts the missing file's path before the closing
    ''' exclamation mark.
    ''' </summary>
    Public Const CUIFileNotFound As String = "CUI file not found: {0}!"

    Public Const AppText As String = "PlanPipe application"
    ''' <summary>
    ''' The &amp; vbCrLf &amp; join is allowed in a Const because every operand is a constant, and
    ''' it splits the text over two lines.
    ''' </summary>
    Public Const Copyright As String = "© ObleRix Ltd 2008 - 2016" & vbCrLf & "www.oblerix.example"
    ''' <summary>
    ''' LicenseLimited takes the expiry through {0}. The other three are fixed states: unlimited,
    ''' expired, or an error.
    ''' </summary>
    Public Const LicenseLimited As String = "Limited license. It will expire on {0}"
    Public Const LicenseUnlimited As String = "Unlimited license."
    Public Const LicenseExpired As String = "License is expired"
    Public Const LicenseError As String = "License error"
  End Class

  Public Class License
    Public Const LicenceNotValid As String = "PlanPipe licence is not valid! Please register your product!"
  End Class

End Class
