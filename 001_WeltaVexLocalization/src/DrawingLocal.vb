''' <summary>
''' Groups the user-facing texts of the drawing side into three nested classes. FormLocal holds form
''' titles, labels, buttons, menu items, input prompts and validation messages. MessageLocal holds
''' notices and questions, and ErrorLocal holds operation errors. Every member is a Public Const
''' String reached by full qualification, such as DrawingLocal.FormLocal.Yes. Constant values are
''' fixed into calling code when that code is built, so callers must be rebuilt before a changed
''' text shows. The classes hold no state and need no call order.
''' </summary>
Public Class DrawingLocal
  ''' <summary>
  ''' Constants are grouped by the form or tab they serve, as the inline headings mark. Several
  ''' texts repeat under different names so that each place can be translated on its own.
  ''' </summary>
  Public Class FormLocal
    'general
    Public Const Yes As String = "Yes"
    Public Const No As String = "No"
    ''' <summary>
    ''' Begins with a period and a space so it can follow a connection index: "1" &amp;
    ''' ConnectionNumber gives "1. connection".
    ''' </summary>
    Public Const ConnectionNumber As String = ". connection"
    Public Const Up As String = "Up"
    Public Const Down As String = "Down"
    Public Const Left As String = "Left"
    Public Const Right As String = "Right"
    ''' <summary>
    ''' These are lower-case display words for Boolean values. They are plain strings and are not
    ''' tied to Boolean.ToString, which yields True and False.
    ''' </summary>
    Public Const TrueValue As String = "true"
    Public Const FalseValue As String = "false"
    'laminatedform
    Public Const LaminatedFormConfirm = "Structure definition modeified and not stored. Modifications will be lost!"
    Public Const OpeningIncomplete As String = "Opening definition is incomplete!"
    Public Const WallIncomplete As String = "Wall definition is incomplete!"
    ''' <summary>
    ''' The text states a rule of at least one wall but carries no check itself, so it has to be
    ''' kept in step by hand with the validation that shows it.
    ''' </summary>
    Public Const WallNeed As String = "At least a wall must be defined!"
    Public Const TypeNeed As String = "Type must have value!"

    'All form names
    Public Const WallForm As String = "Wall"
    Public Const FloorHeatingForm As String = "Floor heating"
    Public Const EQForm As String = "Equipment"
    Public Const LaminatedForm As String = "Laminated structures"
    Public Const RadiatorForm As String = "Radiator"
    Public Const RadiatorValveForm As String = "Radiator valve"
    Public Const PipeForm As String = "Pipe"
    Public Const FittingForm As String = "Fitting"
    Public Const PumpForm As String = "Pump"
    ''' <summary>
    ''' RoomForm and RoomTabPage both read Room, and OpeningsForm and OpeningsGroupBox both read
    ''' Openings. They stay separate constants so a translation can word a window title and a tab or
    ''' box differently.
    ''' </summary>
    Public Const RoomForm As String = "Room"
    Public Const DrawWallForm As String = "Draw wall"
    Public Const ValveForm As String = "Valve"

    'LaminatedForm*****************************************************************************************
    Public Const FamilyLabel As String = "Family:"
    ''' <summary>
    ''' Where a colon appears it is part of the text, as in Family: versus Kind. A translation must
    ''' keep the punctuation each label was written with.
    ''' </summary>
    Public Const KindLabel As String = "Kind"
    Public Const DirectionLabel As String = "Direction"
    'EQForm***********************************************************************************************
    Public Const PressureLabel As String = "Pressure:"
    Public Const DiameterLabel As String = "Diameter:"
    Public Const TypeIdLabel As String = "TypeId:"
    Public Const FixingModeLabel As String = "Fixing mode:"
    Public Const SystemLabel As String = "System:"
    ''' <summary>
    ''' The shown wording is Insertion height, not the member name. Only the wording reaches the
    ''' user.
    ''' </summary>
    Public Const ElevationLabel As String = "Insertion height:"
    Public Const ElbowLabel As String = "Elbow:"
    Public Const TeeLabel As String = "Tee:"
    Public Const FlexCheckBox As String = "Flexible"
    Public Const FixedCheckBox As String = "Fixed"
    Public Const DoubleCheckBox As String = "Double"
    Public Const XAngleLabel As String = "XAngle"
    Public Const YAngleLabel As String = "YAngle"
    Public Const GradientLabel As String = "Gradient"
    Public Const HeightLabel As String = "Height"
    Public Const LengthLabel As String = "Length"
    Public Const ManufacturerLabel As String = "Manufacturer"
    Public Const GroupLabel As String = "Group"
    Public Const NameLabel As String = "Name:"
    Public Const DualDrawingCheckBox As String = "Dual drawing"

    'WallForm***************************************************************************************************
    Public Const OffsetLabel As String = "Offset:"
    'RoomForm********************************************************************************************
    Public Const GroundTLabel As String = "Temperature below:"
    ''' <summary>
    ''' GroundCheckBox and RoofCheckBox both read Not heated but are kept apart so the below and
    ''' above sides can be worded differently in another language.
    ''' </summary>
    Public Const GroundCheckBox As String = "Not heated"
    Public Const RoofTLabel As String = "Temperature above:"
    Public Const RoofCheckBox As String = "Not heated"
    Public Const BesideTLabel As String = "Temperature beside:"
    Public Const BesideCheckBox As String = "Heating beside"

    'mytreeview error messages
    Public Const CanNotRotate As String = "Can not rotate objects, because one or more of them can not rotating in this view!"
    ''' <summary>
    ''' Each of these messages reports that the whole rotate, move or mirror is refused when even
    ''' one selected object cannot take it.
    ''' </summary>
    Public Const CanNotMove As String = "Can not move objects, because one or more of them can not moving to this point!"
    Public Const CanNotMirror As String = "Can not mirror objects, because one or more of them can not mirror to this view"


    Public Const MissingElementsFromPrimerSystem As String = "Missing elements from primer system"

    'RoomForm********************************************************************************************
    'Info Tab
    Public Const NumberLabel As String = "Number:"
    Public Const TypeLabel As String = "Type:"
    Public Const TemperatureLabel As String = "Temperature:"
    Public Const OuterTemperatureLabel As String = "Outer temperature:"
    Public Const TimeFactorLabel As String = "Time factor:"
    Public Const OtherPowerLabel As String = "Other type of heat gain:"
    Public Const SunHeatingPowerCheckBox As String = "Sun heating power"

    'HeatLosses Tab
    Public Const FloorLabel As String = "Floor:"
    Public Const RoofLabel As String = "Roof:"
    ''' <summary>
    ''' The text reads Ventilation, whatever the member name suggests.
    ''' </summary>
    Public Const FiltrationLabel As String = "Ventilation:"
    Public Const AreaLabel As String = "Area:"
    Public Const WaterQtyLabel As String = "Water quantity:"
    Public Const WaterQtyPlusLabel As String = "Plus water qty"
    Public Const FictiveCheckBox As String = "Fictive"
    'Heating Tab
    Public Const HeatingPowerLabel As String = "Heating power:"
    ''' <summary>
    ''' This and HeatingPowerLabel differ only by the trailing colon, so the same words can be
    ''' placed with or without it.
    ''' </summary>
    Public Const HeatingPowerLabel2 As String = "Heating power"
    Public Const RoomHeatingLabel As String = "Heatloss:"
    Public Const FlooringTypeLabel As String = "Flooring type:"
    Public Const ThermalFactorLabel As String = "Thermal factor:"
    Public Const HeatingPowerPerAreaLabel As String = "Heating power per area:"
    'Industrial FH Tab
    Public Const RadiatorPowerLabel As String = "Radiator power"
    Public Const ZoneTypeLabel As String = "Zone type:"
    Public Const AverageTempLabel As String = "Average surface temperature"
    Public Const SoilTypeLabel As String = "Soil type:"
    Public Const HeatLoadLabel As String = "Heat load"
    'Pipe References Tab
    Public Const RoomTabPage As String = "Room"
    Public Const WallsTabPage As String = "Walls"

    'pipe related translates
    '*******************************    
    Public Const FirstFamily As String = "First connection family"
    Public Const SecondFamily As String = "Second connection family"
    Public Const ConHeight As String = "Connection height"
    Public Const ConDirection As String = "Direction of connection"
    Public Const ConAngle As String = "Angle of connection"
    Public Const FirstDiameter As String = "First connection diameter"
    Public Const SecondDiameter As String = "Second connection diameter"
    Public Const EmergencyOverflow As String = "Emergency overflow system"
    Public Const HeatingCable As String = "Heating cable"
    '*******************************

    'WallForm***************************************************************************************************
    Public Const VaporBarrierMembraneLabel As String = "Vapor barrier membrane"
    Public Const IsolationTypeLabel As String = "Isolation type"
    Public Const LaminatedLabel As String = "Laminated structure"
    Public Const SitingLabel As String = "Siting"
    Public Const ArcCheckBox As String = "Arc"
    Public Const UseWholeCheckBox As String = "Use whole room"
    Public Const WidthLabel As String = "Width"
    Public Const InnerLabel As String = "Inner"
    ''' <summary>
    ''' BesideLabel and OpeningsLabel carry their units, °C and m², in brackets inside the text. A
    ''' translation must keep the unit, since no separate unit constant is added here.
    ''' </summary>
    Public Const BesideLabel As String = "Beside [°C]"
    Public Const OpeningsLabel As String = "Opening area [m²]"
    Public Const DisableHatch As String = "Disable hatching"

    'PipeForm*******************************************************************************************************
    Public Const FloorHeightLabel As String = "Floor Height"
    Public Const InclinationLabel As String = "Inclination"

    'PipeForm
    Public Const MainTabPage As String = "Main"
    Public Const ConnectionsTabPage As String = "Connections"

    'one GroupBox
    Public Const OpeningsGroupBox As String = "Openings"

    'ha üres rész is kell:
    'Source:                    Ha three value kell:
    '   <empty>                 " "             {" "}           {" ", " ", " "}
    '   groupname/family        "name"          {"name"}        {"name", " ", "family"}
    '   family/psize/grad       "fam/psiz/gra"  {"fam","psiz","gra"}   {"fam", "psiz", " "}  
    '   Unknown ->              "Unknown"       {"Unknown"}        {"Unknown", Unknown, Unknown}    
    Public Const EmptyComboItem As String = "<empty>"
    Public Const AllComboItem As String = "<all>"


    '***********************************************************************************************************
    'Buttons********************************************************************************************
    Public Const AddButton As String = "Add"
    Public Const RemoveButton As String = "Remove"
    Public Const DrawButton As String = "Draw"
    Public Const EndButton As String = "End"
    Public Const BackButton As String = "Back"
    'Errors for the user forms*************************************************************************
    Public Const OffsetInvalid As String = "Offset must contain value!"
    ''' <summary>
    ''' The text fixes the accepted range at 0 to 360 degrees. If an angle check allows another
    ''' range, this wording must change with it.
    ''' </summary>
    Public Const AngleNumInvalid As String = "Angle must be between 0 and 360 degree!"
    Public Const EmptyManufacturer As String = "Please enter the Manufacturer!"
    Public Const EmptyGroup As String = "Please enter the Group!"
    Public Const EmptyName As String = "Please enter the Name!"
    Public Const EmptyFamily As String = "Please enter the Family"
    Public Const EmptyTypeId As String = "Please enter the TypeId"
    Public Const EmptySystem As String = "Please enter the System"
    Public Const EmptyPressure As String = "Please enter the Pressure!"
    Public Const EmptyDiameter As String = "Please enter the Diameter"
    Public Const EmptyValue As String = "Please enter the Control!"
    Public Const EmptyValve As String = "Please enter the Valve!"
    ''' <summary>
    ''' The ValueMustBe group spells out six numeric rules: integer, number, positive integer,
    ''' positive number, and each positive form with zero also allowed. For example, 0 meets only
    ''' the OrZero variants, and -1 meets none of the positive ones.
    ''' </summary>
    Public Const ValueMustBeInteger As String = "Value must be integer"
    Public Const ValueMustBeDouble As String = "Value must be a number"
    Public Const ValueMustBePositiveInteger As String = "Value must be positive integer"
    Public Const ValueMustBePositiveDouble As String = "Value must be a positive number"
    Public Const ValueMustBePositiveIntegerOrZero As String = "Value must be positive integer or zero"
    Public Const ValueMustBePositiveDoubleOrZero As String = "Value must be a positive number or zero"
    ''' <summary>
    ''' States that return must be below supply. Supply 70 with return 55 fits the rule, while
    ''' return 70 against supply 70 does not, since the text says lower.
    ''' </summary>
    Public Const ReturnMustBeLower As String = "Return temperature must be lower then supply temperature!"

    '' EQ menu
    Public Const EQPublicConnection As String = "Public connections"
    Public Const EQOthers As String = "Other equipments"

    'Fitting menu
    Public Const FittingCoupling As String = "Coupling"
    Public Const FittingCleanerCoupling As String = "Cleaner coupling"
    Public Const ShortCoupling As String = "Short coupling"
    Public Const LongCoupling As String = "Long coupling"
    Public Const FittingCross As String = "Cross"
    Public Const FittingElbow As String = "Elbow"
    Public Const FittingPlug As String = "Plug"
    ''' <summary>
    ''' The menu caption reads T-piece, while WC_Material_Fittings_Tee in the water calculation
    ''' texts reads Tee. The same part can therefore be named differently in menus and material
    ''' lists.
    ''' </summary>
    Public Const FittingTee As String = "T-piece"
    Public Const FittingValve As String = "Valve"
    Public Const FittingWallpiece As String = "Wall piece"
    Public Const FittingY As String = "Y"
    Public Const SignFixHold As String = "Fix pipehold"
    '*********************************************************************************************************
    'Commands from PointInputForm*****************************************************************************
    Public Const EnterPosition As String = "Enter position: "
    ''' <summary>
    ''' Command-line prompts end in a colon and a space so typed input appears after the prompt.
    ''' EraseSource is a yes/no question and ends in a question mark instead.
    ''' </summary>
    Public Const EnterStartPosition As String = "Enter start position: "
    Public Const EnterEndPosition As String = "Enter end position: "
    Public Const EnterAngle As String = "Enter angle: "
    Public Const EnterStampPosition As String = "Enter stamp position: "
    Public Const EnterConnectionPosition As String = "Enter connections position: "
    Public Const EnterMoveBasePoint As String = "Enter base point of move: "
    Public Const EnterRotationBasePoint As String = "Enter base point of rotation: "
    Public Const EnterRotationAngle As String = "Enter angle of rotation: "
    Public Const EnterMoveTo As String = "Enter point where to move: "
    Public Const SpecifyMirrorFirstPoint As String = "Specify first point of mirror line: "
    Public Const SpecifyMirrorSecondPoint As String = "Specify second point of mirror line: "
    Public Const EraseSource As String = "Erase source objects?"

    'FixForms
    Public Const ULabel As String = "U:"
    Public Const FontSizeLabel As String = "Font size:"
    'PipeForm
    Public Const ConnectTypeLabel As String = "Connect type:"
    Public Const SelectLabel As String = "Select"
    'ValveForm
    Public Const Valve1Label As String = "Supply valve:"
    ''' <summary>
    ''' Valve1Label is the supply valve and Valve2Label the return valve, so the digit in the name
    ''' maps to supply and return in that order.
    ''' </summary>
    Public Const Valve2Label As String = "Return valve:"
    Public Const SelectInsertionPoint As String = "Select insertion point:"
    'Radiator Calculation attrs 
    Public Const SupplyTempLabel As String = "Supply temperature:"
    Public Const ReturnTempLabel As String = "Return temperature:"
    Public Const PlacingModeLabel As String = "Placing mode:"
    Public Const PipeDistanceLabel As String = "Pipe distance:"
    Public Const PipeLengthLabel As String = "Pipe length:"

    'Window open
    Public Const OpeningsForm As String = "Openings"
    Public Const OpeningName As String = "Name"
    ''' <summary>
    ''' The width and height captions are in millimetres, while the wall form's OpeningsLabel speaks
    ''' of m². Inputs here and the area total there use different units.
    ''' </summary>
    Public Const OpeningWidth As String = "Width mm"
    Public Const OpeningHeight As String = "Height mm"
    Public Const OpeningType As String = "Type"
    Public Const OpeningAdd As String = "New"
    Public Const OpeningCancel As String = "Cancel"
    Public Const OpeningRemove As String = "Remove"
    Public Const OpeningAffu As String = "Required U:"

    'FixForm (Legend)
    Public Const SimbolSizeTxt As String = "Symbol size [mm]"
    Public Const GroundPlanTxt As String = "Cut distance [mm]"

    'FH manifold form
    Public Const FHManifoldForm As String = "Floorheating Manifold"
    Public Const Circle As String = "Circle"
    Public Const Resistance As String = "Resistance"
    Public Const TransferBoxFrom As String = "Transfer box"
    Public Const AutoConnectToManifold As String = "Manifold automatically connected"
    Public Const DistanceFromManifold As String = "Distance from manifold"
    Public Const EmptyDistanceFromManifold As String = "Please set the distance from the manifold!"

    'Series connection of the circuits
    Public Const SeriesConnectionOfCircuits As String = "Series connections of the circuits"
    ''' <summary>
    ''' The message lists six accepted separators: comma, semicolon, plus, underscore, hyphen and
    ''' colon. It holds no logic, so the list must be kept in step by hand with whatever splits the
    ''' series text.
    ''' </summary>
    Public Const SeriesConnectionsError As String = "Incorrect or duplicated parameters. Use one of the following separators: ',' ';' '+' '_' '-' ':'"

    'Floor heating placing mode
    '*************************
    Public Const FloorHeatingPlacingMode_Serpentine As String = "Serpentine"
    ''' <summary>
    ''' The member names put the mode after an underscore, the same pattern the industrial constants
    ''' below follow with family and flooring type.
    ''' </summary>
    Public Const FloorHeatingPlacingMode_Spiral As String = "Spiral"
    Public Const FloorHeatingPlacingMode_DoubleSerpentine As String = "Double serpentine"

    'Industrial FloorHeating
    Public Const IndustrialFloorHeating_FlooringType_Wet_Estrich As String = "Estrich"
    ''' <summary>
    ''' Names run family type, then Wet, Dry or Soil, then flooring kind, giving three entries per
    ''' family. A new flooring kind should take the prefix of its family.
    ''' </summary>
    Public Const IndustrialFloorHeating_FlooringType_Wet_Ceramic As String = "Ceramic"
    Public Const IndustrialFloorHeating_FlooringType_Wet_SyntheticResin As String = "Synthetic resin"
    Public Const IndustrialFloorHeating_FlooringType_Dry_PVC As String = "PVC - solid"
    Public Const IndustrialFloorHeating_FlooringType_Dry_WoodSolid As String = "Wood - solid"
    Public Const IndustrialFloorHeating_FlooringType_Dry_WoodCellular As String = "Wood - cellular"
    Public Const IndustrialFloorHeating_FlooringType_Soil_Sand As String = "Sand"
    Public Const IndustrialFloorHeating_FlooringType_Soil_Mixed As String = "Mixed soil"
    Public Const IndustrialFloorHeating_FlooringType_Soil_GermanStandard As String = "German standard"

    'Industrial FloorHeating forms
    Public Const IndustrialFloorHeating As String = "Industrial FloorHeating"
    ''' <summary>
    ''' The three FamilyType texts name the same Wet, Dry and Soil groups as the flooring types
    ''' above. The Soil entries then add the base-line prompts and two geometry errors.
    ''' </summary>
    Public Const IndustrialFloorHeating_Families As String = "Industrial floorheating families"
    Public Const IndustrialFloorHeating_FamilyType_Wet As String = "Wet type industrial floorheating"
    Public Const IndustrialFloorHeating_FamilyType_Dry As String = "Dry type industrial floorheating"
    Public Const IndustrialFloorHeating_FamilyType_Soil As String = "Soil heating system"
    Public Const IndustrialFloorHeating_Soil_SelectBaseLine As String = "Select base line"
    Public Const IndustrialFloorHeating_Soil_SelectBaseLineDistance As String = "Set base line distance"
    ''' <summary>
    ''' The two Soil errors state two rules: the area must be rectangular, and the base line pipe
    ''' must be long enough. The second message tells the user to lengthen it.
    ''' </summary>
    Public Const IndustrialFloorHeating_Soil_InvaidGeometry As String = "Invalid geometry! The geometry is not rectangle!"
    Public Const IndustrialFloorHeating_Soil_InvaidBlockParams As String = "Invalid length of base line pipe! Increase the length of base line pipe!"
  End Class

  ''' <summary>
  ''' LaminatedUMustValue and FixUMustValue report missing input. The three Cannot texts refuse a
  ''' fitting or pipe placement, and the last asks whether to reuse a pipe found at the picked
  ''' point.
  ''' </summary>
  Public Class MessageLocal
    Public Const LaminatedUMustValue As String = "You must specify laminated structure!"
    Public Const FixUMustValue As String = "Please enter the U value!"
    Public Const CannotPlaceFittingOnConnection As String = "Can not place fitting on the connection!"
    Public Const CannotInsertFittingIntoPipe As String = "Can not insert this fitting into the pipe!"
    Public Const CannotStartPipeOnConnection As String = "Can not start this pipe from the connection!"
    Public Const PlanPipeStart As String = "Pipe found under operature! Would you like to use it?"
  End Class

  ''' <summary>
  ''' Errors for document state and geometry: an unassigned document, one not in drawing mode or not
  ''' saved, an open wall polygon, a connection point off its polygon, and an empty selection.
  ''' </summary>
  Public Class ErrorLocal
    Public Const DocumentNotAssigned As String = "Document is not assigned!"
    Public Const DocumentNotDrawing As String = "Document is not in drawing mode"
    Public Const PolyWallNotClosed As String = "The created polygon (wall) is not properly closed!"
    Public Const ConnPointMustOnPolygon As String = "Connection point must fit on polygon!"
    Public Const ErrNoSelectedObject As String = "There is not selected object for the operation!"
    Public Const DocumentNotSaved As String = "Document is not saved! Please save the document to continue."
  End Class

End Class
