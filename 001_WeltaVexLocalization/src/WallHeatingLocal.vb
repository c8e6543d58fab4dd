''' <summary>
''' Supplies the English texts for surface heating and cooling: the item and area drawing forms,
''' power and temperature labels, input validation messages, and material names for SLAB16 panels
''' and industrial floor heating fittings. All texts sit in WallHeatingLocal2, nested in
''' WallHeatingLocal beside EmptyLocal, which declares no members. As constants they are copied into
''' calling code when it compiles, so edits need a rebuild of every user.
''' </summary>
Public Class WallHeatingLocal

    Public Class EmptyLocal
    End Class

    Public Class WallHeatingLocal2

        Public Const WallHeatingForm As String = "Surface heating/cooling item"
        ''' <summary>
        ''' Creating and Editing begin with a space so they can be appended to WallHeatingForm.
        ''' WallHeatingForm &amp; Creating gives "Surface heating/cooling item creating".
        ''' </summary>
        Public Const Creating As String = " creating"
        Public Const Editing As String = " editing"
        Public Const Selected As String = "Selected"
        ''' <summary>
        ''' The lowercase forms Wet_l, Dry_l, Wall_l, Ceil_l and Slab_l are separate from the
        ''' capitalized Wet, Dry, Wall and Ceiling below, so each form can be translated on its own.
        ''' </summary>
        Public Const Wet_l As String = "wet"
        Public Const Dry_l As String = "dry"
        Public Const Wall_l As String = "wall"
        Public Const Ceil_l As String = "ceiling"
        Public Const Slab_l As String = "slab"
        Public Const Element As String = "surface c/h item"
        Public Const WrongElement As String = "Not appropriate item! Selection"
        Public Const WrongElement_Area As String = "Not appropriate item! Too small area!"
        Public Const Registers As String = "Registers"
        Public Const Register As String = "register"
        Public Const ItemSelectedAlready As String = "This item is already selected!"
        ''' <summary>
        ''' The text is "circle" although the member is named Circuit, and the plural Circuits reads
        ''' "Circles". Search by both name and text when tracing a string.
        ''' </summary>
        Public Const Circuit As String = "circle"
        Public Const Slab16Panel As String = "SLAB16 cooling-heating panel which can be installed in monolithic concrete structures"

        Public Const LabelFunction As String = "Function"
        Public Const ConnectedPipeDiameter As String = "Connected pipe diameter"
        Public Const Cladding As String = "Cover type"
        Public Const Heating As String = "Heating"
        Public Const Cooling As String = "Cooling"
        Public Const Hatching As String = "Hatch"
        Public Const Circuits As String = "Circles"
        Public Const CoolingPower As String = "Cooling power"
        Public Const CoolingPowerPerArea As String = "Cooling power / area"
        Public Const AverageTemp As String = "Average surface temperature"
        Public Const AverageHeatingTemp As String = "Average heating surface temperature"
        Public Const AverageCoolingTemp As String = "Average cooling surface temperature"
        Public Const SurfaceHeatingPower As String = "Surface heating power"
        Public Const SurfaceCoolingPower As String = "Surface cooling power"
        Public Const SurfacePowers As String = "Surface h/c power"
        Public Const WallHeatingFieldForm As String = "Surface cooling/heating area drawing"
        Public Const System As String = "System"
        Public Const Wet As String = "Wet"
        Public Const Dry As String = "Dry"
        Public Const Type As String = "Type"
        Public Const Wall As String = "Wall"
        Public Const Ceiling As String = "Ceiling"
        Public Const Draw As String = "Place off"
        Public Const EndDraw As String = "Finish"
        Public Const Drawn As String = "Placed"
        Public Const Paneltype As String = "Panel type"
        Public Const CalcArea As String = "Calculated area"
        Public Const PosB As String = "Position down"
        Public Const PosT As String = "Position up"
        ''' <summary>
        ''' The rule is strict: position down must be below position up, so equal values such as
        ''' 1200 and 1200 break it.
        ''' </summary>
        Public Const PosTPosB As String = "The position down must be less than the position up!"
        ''' <summary>
        ''' At least one of Heating and Cooling must be chosen; choosing both also satisfies the
        ''' rule.
        ''' </summary>
        Public Const SelectHC As String = "Select at least one function!"
        ''' <summary>
        ''' Positive excludes zero: 1 meets the rule, while 0 and -2 do not.
        ''' </summary>
        Public Const SetCirc As String = "Must be a positive integer!"
        Public Const Refrigerant As String = "Refrigerant"
        Public Const Viscosity As String = "Viscosity"
        Public Const Density As String = "Density"
        Public Const RoomCoolingTemp As String = "Cooling temperature"
        ''' <summary>
        ''' The rule needs return above supply: supply 16 with return 19 fits, and equal values do
        ''' not.
        ''' </summary>
        Public Const ReturnMustBeHigher As String = "The return temperature must be higher than the supply temperature!"
        Public Const SelectField As String = "Select an area!"
        Public Const SelectWetGroup As String = "Select a heating/cooling group with wet system!"
        Public Const SelectGroup As String = "Select a heating/cooling group!"
        Public Const DryPanels As String = "Dry panels"
        Public Const WetPanels As String = "Wet panels"
        Public Const SurfaceElements As String = "Surface heating/cooling items"
        Public Const Fastenings As String = "Fastenings"
        Public Const Wallheatingpipes As String = "Wallheating pipes"
        Public Const Slabheatingpipes As String = "Slabheating pipes"
        Public Const Wallheatinglinkpipes As String = ""
        Public Const FlooringThermalFactor As String = ""
        ''' <summary>
        ''' These are the SLAB16 option words, shown lowercase: connection direction left or right,
        ''' and slab type inner or roof.
        ''' </summary>
        Public Const SLAB16_ConnDir_Left As String = "left"
        Public Const SLAB16_ConnDir_Right As String = "right"
        Public Const SLAB16_SlabType_Inner As String = "inner"
        Public Const SLAB16_SlabType_Roof As String = "roof"
        Public Const SLAB16_Panels As String = "Slab16 panels"
        Public Const SLAB16_PanelList As String = "Slab16 panel list"
        Public Const SLAB16_TotalArea As String = "Total surface"
        Public Const SLAB16_TotalConnectingPipes As String = "Total length of connecting pipes"
        Public Const SLAB16_TotalProtectiveTubes As String = "Total length of protective tubes"
        Public Const SLAB16_DirectionOfConenction As String = "Direction of connection"
        Public Const SLAB16_Surface As String = "Surface"
        Public Const SLAB16_ConnectingPipes As String = "Connecting pipe length"
        Public Const SLAB16_PipeLengthInPanel As String = "Total length of pipes in panel"
        Public Const SLAB16_TotalProtectiveTubesInPanel As String = "Total length of protective tubes in panel"
        Public Const SLAB16_Parameters As String = "Slab16 parameters"
        ''' <summary>
        ''' Tells the user that the floor heating adjustment must run before the label is placed.
        ''' </summary>
        Public Const SLAB16_RunCalculation As String = "Run floor heating system adjustment, before placing the label!"
        Public Const SLAB16_SlabType As String = "Slab type"
        Public Const SLAB16_TotalQuantities As String = "Sum of quantities"
        Public Const SLAB16_WH_SLCON As String = "Five layer tube with aluminium lining in silver colour"
        ''' <summary>
        ''' The two apostrophes are literal characters inside the double-quoted string. They start
        ''' no comment and escape nothing, since in Visual Basic only a doubled double quote
        ''' escapes.
        ''' </summary>
        Public Const SLAB16_RP_KVA As String = "3/4'', for tube 16"
        Public Const SLAB16_PistonMover As String = "Piston mover 2-cores 230V closed in default state"
        Public Const SLAB16_Isolation As String = "Isolation for manifold, 2 pcs / box"
        Public Const SLAB16_CopperFitting As String = "Copper coupling"
        Public Const SLAB16_PexAlPex As String = "PEX-AL-PEX tube 16x2 mm isolated BLUE"
        Public Const SLAB16_PVCPipe As String = "PVC light protective tube"
        Public Const SLAB16_ProtectiveTube As String = "Mounting rail for protective tube"
        Public Const SLAB16_PEProtectiveRibbedTube As String = "PE ribbed protective tube, BLUE"
        Public Const SLAB16_BoubleSepartor As String = "Bouble separator"

        ''' <summary>
        ''' Holds the material names of the electrofusion elbow, plug and sleeve listed for
        ''' industrial floor heating in soil.
        ''' </summary>
        Public Const IndustrialFloorHeatingSoil_Elbow As String = "Electrofusion elbow PE100 SDR11"
        Public Const IndustrialFloorHeatingSoil_Plug As String = "Electrofusion plug PE100 SDR11"
        Public Const IndustrialFloorHeatingSoil_Coupling As String = "Electrofusion sleeve PE100 SDR11"


    End Class
End Class
