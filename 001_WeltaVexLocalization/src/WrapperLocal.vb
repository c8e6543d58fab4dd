''' <summary>
''' Groups the program's fixed English display text into nested classes of string constants, one
''' class per kind of text: property categories, error messages, property labels, property
''' descriptions, property-palette text, selection-count text and a single extra word. Nothing here
''' holds state or runs logic; other code reads the values by full path, such as
''' WrapperLocal.Name.HeatLoad. Name and Description mostly share member names, so a member such as
''' PipeDiameter has both a short label and a longer wording, though each class also has members the
''' other lacks. Every member is a Const, so its value is copied into compiled callers, and callers
''' in other assemblies see an edited string only after they are rebuilt.
''' </summary>
Public Class WrapperLocal

#Region "Categories"

    ''' <summary>
    ''' Each of the seven values is spelled exactly like its member name. Inside this class, the
    ''' bare word Others means the constant here, not the sibling WrapperLocal.Others class.
    ''' </summary>
    Public Class Category
        Public Const Commercial As String = "Commercial"
        Public Const Geometry As String = "Geometry"
        Public Const Room As String = "Room"
        Public Const Connection As String = "Connection"
        Public Const Others As String = "Others"
        Public Const Comments As String = "Comments"
        Public Const Physical As String = "Physical"
    End Class

#End Region

#Region "Errors"
    ''' <summary>
    ''' Most of these are complete sentences. ObjectNotFound is the only one with a format
    ''' placeholder, so it alone has to pass through String.Format; without that, the raw {0:G}
    ''' appears in the message.
    ''' </summary>
    Public Class ErrorLocal
        Public Const BlockTableAlreadyExists As String = "BlockTableRecord already exists"
        Public Const CannotGetBlocktableRecord As String = "Blocktable record not available"
        ''' <summary>
        ''' {0:G} asks for the general format of argument 0. For example,
        ''' String.Format(ObjectNotFound, 42) gives "Object not found in database with typeid: 42!".
        ''' Calling String.Format with this text and no argument throws a FormatException, because
        ''' index 0 has nothing to fill it.
        ''' </summary>
        Public Const ObjectNotFound As String = "Object not found in database with typeid: {0:G}!"
        Public Const MissingDynamicProperty As String = "Missing dynamic block parameters!"
        Public Const WrapperMustHaveValue As String = "Wrapper must have value!"
        Public Const DatabaseMustHaveValue As String = "Database must have value!"
        Public Const TransactionMustHaveValue As String = "Transaction must have value!"
        ''' <summary>
        ''' The rotate, mirror and move texts are three separate fixed sentences rather than one
        ''' formatted string, so each can be reworded without touching the others.
        ''' </summary>
        Public Const CanNotRotate As String = "Can not rotate objects!"
        Public Const CanNotMirror As String = "Can not mirror objects!"
        Public Const CanNotMove As String = "Can not move objects!"
    End Class
#End Region

#Region "Names"
    ''' <summary>
    ''' Short property labels. Several carry their unit in square brackets inside the text; for
    ''' example, Diameter reads "Diameter [mm]". The unit shown beside a value therefore comes from
    ''' this string and has to be edited here if that value's unit changes.
    ''' </summary>
    Public Class Name
        Public Const HeatLoad As String = "Heat load"
        Public Const Walls As String = "Walls"
        Public Const Openings As String = "Openings"
        Public Const Distance As String = "Distance"
        Public Const PlacingMode As String = "Placing mode"
        Public Const SupplyTemp As String = "Supply temperature"
        Public Const ReturnTemp As String = "Return temperature"
        Public Const HeatSupplyTemp As String = "Supply water temperature (heating)"
        Public Const HeatReturnTemp As String = "Return water temperature (heating)"
        Public Const CoolSupplyTemp As String = "Supply water temperature (cooling)"
        Public Const CoolReturnTemp As String = "Return water temperature (cooling)"
        Public Const ThermalFact As String = "Thermal factor"
        Public Const PipeType As String = "Pipe typeId"
        Public Const PipeLength As String = "Pipe length"
        Public Const PipeDiameter As String = "Pipe diameter"
        Public Const PressureDrop As String = "Pressure drop"
        Public Const Connections As String = "Connections"
        Public Const WindSpeed As String = "Wind speed"
        Public Const BasePipeDiameter As String = "Base pipe diameter"
        Public Const BasePipeSpacing As String = "Base pipe spacing"
        Public Const BasePipeMaxDistFromActArea As String = "Base pipe max. distance"
        ''' <summary>
        ''' The member is spelled TymeFactor, but its text reads "Time factor". The same member
        ''' spelling is used again in Description.
        ''' </summary>
        Public Const TymeFactor As String = "Time factor"
        Public Const Temperature As String = "Temperature"
        Public Const OuterTemperature As String = "Outer temperature"
        Public Const SunHeatingPower As String = "Sun heating power"
        Public Const b As String = "Name"
        Public Const RoomType As String = "RoomType"
        Public Const OtherPower As String = "Other type oh heat gain"
        Public Const Floor As String = "Floor"
        Public Const Roof As String = "Roof"
        ''' <summary>
        ''' Filtration and FiltrationValue appear as "Ventilation" and "Ventilation value". The
        ''' member names and the shown words differ, so search by member name rather than by the
        ''' visible text.
        ''' </summary>
        Public Const Filtration As String = "Ventilation"
        Public Const FiltrationValue As String = "Ventilation value"
        Public Const Area As String = "Area"
        Public Const IsolationType As String = "Isolation type"
        Public Const VaporBarrierMembrane As String = "Vapor barrier membrane"
        Public Const CalcArea As String = "Area for calculation [m^2]"
        Public Const WaterQty As String = "Water quantity"
        Public Const HeatingPower As String = "Heating power"
        Public Const HeatedPower As String = "Heated power"
        Public Const HeatingRequirementPerArea As String = "Heating requirement / area"
        Public Const HeatingPowerPerArea As String = "Heating power per area"
        ''' <summary>
        ''' Unlike the other labels in this class, this text includes the watt unit in round
        ''' brackets and ends with a colon.
        ''' </summary>
        Public Const FullHeatingPower As String = "Full heating power (W):"
        Public Const Heaters As String = "Heaters"
        Public Const Generated As String = "Generated"
        Public Const IsLaminated As String = "Laminated structure?"
        Public Const LaminatedType As String = "Laminated type"
        Public Const AdjustmentFactor As String = "Adjustment factor"
        Public Const LaminatedDescription As String = "Description"
        Public Const Number As String = "Number"
        Public Const Position As String = "Position"
        Public Const Normal As String = "Normal"
        Public Const Rotation As String = "Rotation"
        Public Const TypeId As String = "TypeId"
        Public Const TypeName As String = "Typename"
        Public Const Family As String = "Family"
        Public Const System As String = "System"
        Public Const Pressure As String = "Pressure"
        Public Const ZoneType As String = "Zonetype"
        Public Const HandleID As String = "ID"

        ''' <summary>
        ''' Diameter0 to Diameter3, Length0 to Length3 and Connectivity0 to Connectivity3 number
        ''' four connections starting from 0, while Height0 and Height1 cover only the first two.
        ''' The digit is part of the text, so a fifth connection would need its own new constant in
        ''' each group.
        ''' </summary>
        Public Const Diameter As String = "Diameter [mm]"
        Public Const InnerDiameter As String = "Inner diameter [mm]"
        Public Const OuterDiameter As String = "Outer diameter [mm]"
        Public Const Fixed As String = "Fixed"
        Public Const FixingMode As String = "Fixing mode"
        Public Const Diameter0 As String = "Diameter0 [mm]"
        Public Const Diameter1 As String = "Diameter1 [mm]"
        Public Const Diameter2 As String = "Diameter2 [mm]"
        Public Const Diameter3 As String = "Diameter3 [mm]"
        Public Const Length0 As String = "Length0 [mm]"
        Public Const Length1 As String = "Length1 [mm]"
        Public Const Length2 As String = "Length2 [mm]"
        Public Const Length3 As String = "Length3 [mm]"
        Public Const Connectivity As String = "Connectivity"
        Public Const Connectivity0 As String = "Connectivity0"
        Public Const Connectivity1 As String = "Connectivity1"
        Public Const Connectivity2 As String = "Connectivity2"
        Public Const Connectivity3 As String = "Connectivity3"
        Public Const Width As String = "Width"
        ''' <summary>
        ''' Length4 holds the bare word "Length", while the member named Length further down holds
        ''' "Length [mm]". The digit in Length4's name does not continue the Length0 to Length3
        ''' numbering, and its text has no number.
        ''' </summary>
        Public Const Length4 As String = "Length"
        Public Const Height As String = "Height"
        Public Const Height0 As String = "Height0"
        Public Const Height1 As String = "Height1"
        Public Const U As String = "U"

        ''' <summary>
        ''' These five members also exist in Description under the same names. The Description
        ''' copies of MaxVelocity and ConnHeight drop the bracketed unit.
        ''' </summary>
        Public Const RoomName As String = "Room name"
        Public Const RoomNumber As String = "Room number"
        Public Const MaxVelocity As String = "Max. velocity [m/s]"
        Public Const isHeight As String = "Connection height is be can"
        Public Const ConnHeight As String = "Connection height [mm]"

        Public Const Material As String = "Material"
        Public Const Angle As String = "Angle [°]"
        Public Const Angle2 As String = "Angle2 [°]"
        Public Const Angle3 As String = "Angle3 [°]"
        Public Const CanInsertToPipe As String = "Can insert to pipe"
        Public Const InsertToPipeConnection As String = "Opposite connection"
        Public Const InsertToPipeSymmetric As String = "Symmetric"
        Public Const Comment1 As String = "Comment1"
        Public Const Comment2 As String = "Comment2"
        Public Const Comment3 As String = "Comment3"
        Public Const Comment4 As String = "Comment4"
        Public Const ConnectType As String = "Connection type"
        Public Const Valve1 As String = "First valve"
        Public Const Valve2 As String = "Second valve"
        Public Const PressureDrop1 As String = "Pressure drop until radiator 1"
        Public Const PressureDrop2 As String = "Pressure drop until radiator 2"
        Public Const ValvePosition As String = "Valve position"
        ''' <summary>
        ''' Velocity shows a volume flow in litres per second, while v_flow below shows a flow
        ''' velocity in metres per second. Despite their member names, the two labels carry
        ''' different units.
        ''' </summary>
        Public Const Length As String = "Length [mm]"
        Public Const Velocity As String = "Flow [l/s]"
        Public Const Equivalence As String = "Stuck equivalence"
        Public Const NFactor As String = "N-Factor"
        Public Const NFactorWater As String = "N-Factor Water"
        Public Const KFactor As String = "K-Factor'"
        Public Const v_flow As String = "Flow velocity [m/s]"
        ''' <summary>
        ''' p_s and p_sum both give pascals in the label. Here p_sum is worded as a summed loss,
        ''' whereas Description.p_sum words it as a delta pressure.
        ''' </summary>
        Public Const p_s As String = "Friction loss [Pa]"
        Public Const p_sum As String = "Summa pressure loss [Pa]"
        Public Const hperd As String = "h/d"
        Public Const gradient As String = "Gradient [°/°°]"

        Public Const LaminatedStructureName As String = "Laminated structure name"
        ''' <summary>
        ''' This holds the same text as U above, so the two labels look identical on screen and a
        ''' string comparison cannot tell them apart.
        ''' </summary>
        Public Const LaminatedStructureU As String = "U"

        Public Const Volume As String = "Volume"
        Public Const Distance1 As String = "Distance 1"
        Public Const Distance2 As String = "Distance 2"
        Public Const StrangN As String = "Strang Number"
        Public Const FHMixing As String = "Mixing"
        Public Const FHMBox As String = "Box"
        Public Const LowPosition As String = "Bottom position [mm]"
        Public Const HighPosition As String = "Top position [mm]"
        Public Const Runoff As String = "Run off coefficient"

        Public Const Rooftype As String = "Roof type"
        Public Const Fictive As String = "Fictiv"
        Public Const RoofDrainCount As String = "Count of Roofdrains"
        Public Const RoofDrains As String = "Roofdrains"
        Public Const EmergencyOverflowSystem As String = "Emergency overflow system"

        Public Const HeatingCable As String = "Heating cable"
        Public Const UsedPressure As String = "System pressure [Pa]"

        ''' <summary>
        ''' These three members join a group word and an item with an underscore. None of them has a
        ''' Description counterpart, and neither does UsedPressure or the roof-drain labels above.
        ''' </summary>
        Public Const Furnace_furnace As String = "Furnace"
        Public Const TransferBox_AutoManifoldConnection As String = "Automatic connection to floor heating manifold"
        Public Const TransferBox_DistanceFromManifold As String = "Distance from floor heating manifold"

    End Class
#End Region

#Region "Descriptions"
    ''' <summary>
    ''' Longer wording for properties, using the same member names as Name where both exist. The
    ''' sets differ: Description has RoomHeight, ZAngle, FixedDiameter, WallLength, WallHeight,
    ''' ElbowAngle, TeeAngle and XYAngle1 to XYAngle3, which Name lacks. Labels such as
    ''' Name.HeatLoad and Name.Openings have no description here, so not every label has a matching
    ''' text in this class.
    ''' </summary>
    Public Class Description
        Public Const Connections As String = "Connections of entity"
        Public Const Walls As String = "Walls"
        Public Const Distance As String = "Distance"
        Public Const PlacingMode As String = "Placing mode"
        Public Const SupplyTemp As String = "Supply temperature"
        Public Const ReturnTemp As String = "Return temperature"
        Public Const ThermalFact As String = "Thermal factor"
        Public Const PipeType As String = "Pipe typeId"
        Public Const PipeDiameter As String = "Pipe diameter"
        Public Const PressureDrop As String = "Pressure drop"
        Public Const WindSpeed As String = "Wind speed"
        Public Const BasePipeDiameter As String = "Base pipe diameter"
        Public Const BasePipeSpacing As String = "Base pipe spacing"
        Public Const BasePipeMaxDistFromActArea As String = "Base pipe max. distance"
        Public Const TymeFactor As String = "Time factor"
        Public Const Temperature As String = "Temperature"
        Public Const OuterTemperature As String = "Outer temperature"
        Public Const SunHeatingPower As String = "Sun heating power"

        Public Const RoomName As String = "Room name"
        Public Const RoomNumber As String = "Room number"
        Public Const MaxVelocity As String = "Max. velocity"
        Public Const isHeight As String = "Connection height is be can"
        Public Const ConnHeight As String = "Connection height"

        ''' <summary>
        ''' Inside this class, the bare word Name means this constant and not the sibling
        ''' WrapperLocal.Name class. Likewise, the System member here and in Name hides the System
        ''' namespace for any code added inside these classes unless it is written Global.System.
        ''' </summary>
        Public Const Name As String = "Name"
        Public Const RoomType As String = "Room type"
        Public Const RoomHeight As String = "Room height"
        Public Const OtherPower As String = "Other type of heat gain"
        Public Const Floor As String = "Floor"
        Public Const Roof As String = "Roof"
        Public Const Filtration As String = "Ventilation"
        Public Const FiltrationValue As String = "Ventilation value"
        Public Const Area As String = "Area"
        Public Const IsolationType As String = "Isolation type"
        Public Const VaporBarrierMembrane As String = "Vapor barrier membrane"
        Public Const CalcArea As String = "Area for calculation [m^2]"
        Public Const WaterQty As String = "Water quantity"
        Public Const HeatingPower As String = "Heating power"
        Public Const HeatedPower As String = "Heated power"
        Public Const HeatingPowerPerArea As String = "Heating power / area"
        Public Const HeatingRequirementPerArea As String = "Heating requirement per area"

        Public Const Heaters As String = "Heaters"
        ''' <summary>
        ''' The wording spells out what the short Name.Generated label stands for.
        ''' </summary>
        Public Const Generated As String = "Generated, not user created"

        Public Const IsLaminated As String = "Laminated structure?"
        Public Const LaminatedType As String = "Laminated type of wall"
        Public Const AdjustmentFactor As String = "Adjustment factor of wall"
        Public Const LaminatedDescription As String = "Description of laminated structure"

        Public Const Number As String = "Number of the object"
        Public Const Position As String = "Position of the object"
        Public Const Normal As String = "Normal vector of the object"
        ''' <summary>
        ''' Rotation and ZAngle describe two different turns, one around the object's normal vector
        ''' and one around the Z axis. Name has a Rotation label but no ZAngle label.
        ''' </summary>
        Public Const Rotation As String = "Rotation around the normal vector"
        Public Const ZAngle As String = "Rotation around Z-axis"
        Public Const TypeId As String = "TypeID of the object"
        Public Const TypeName As String = "Typename of the object"
        Public Const Family As String = "Family of the object"
        Public Const System As String = "System of the object"
        Public Const Pressure As String = "Pressure of the object"

        ''' <summary>
        ''' FixedDiameter's wording goes with Name.Fixed, but the two do not share a member name,
        ''' unlike most entries here.
        ''' </summary>
        Public Const Diameter As String = "The diameter of the object"
        Public Const InnerDiameter As String = "The inner diameter of the object"
        Public Const OuterDiameter As String = "The outer diameter of the object"
        Public Const FixedDiameter As String = "The diameter of the object is fixed"
        Public Const FixingMode As String = "Fixing mode"
        ''' <summary>
        ''' Connection numbering starts at no.0 and matches the digit in the member name. For
        ''' example, Diameter2 describes the third connection and Height1 the second.
        ''' </summary>
        Public Const Diameter0 As String = "The diameter of connection no.0"
        Public Const Diameter1 As String = "The diameter of connection no.1"
        Public Const Diameter2 As String = "The diameter of connection no.2"
        Public Const Diameter3 As String = "The diameter of connection no.3"
        Public Const Length0 As String = "The length of connection no.0"
        Public Const Length1 As String = "The length of connection no.1"
        Public Const Length2 As String = "The length of connection no.2"
        Public Const Length3 As String = "The length of connection no.3"
        Public Const Connectivity As String = "The connectivity of the object"
        Public Const Connectivity0 As String = "The connectivity of connection no.0"
        Public Const Connectivity1 As String = "The connectivity of connection no.1"
        Public Const Connectivity2 As String = "The connectivity of connection no.2"
        Public Const Connectivity3 As String = "The connectivity of connection no.3"
        Public Const Width As String = "Width of the entity"
        Public Const Height As String = "Height of the entity"
        Public Const Height0 As String = "Height of the connection no.0"
        Public Const Height1 As String = "Height of the connection no.1"
        Public Const Length As String = "Length of the entity"

        Public Const ConnectType As String = "Connection type"
        Public Const Valve1 As String = "Valve 1"
        Public Const Valve2 As String = "Valve 2"
        Public Const PressureDrop1 As String = "Pressure drop 1"
        Public Const PressureDrop2 As String = "Pressure drop 2"
        ''' <summary>
        ''' Description.U and Description.LaminatedStructureU hold different texts even though
        ''' Name.U and Name.LaminatedStructureU both hold "U". The description is therefore the only
        ''' text that separates the two.
        ''' </summary>
        Public Const U As String = "Thermal conductivity of the entity"
        Public Const ValvePosition As String = "Valve position"
        Public Const WallLength As String = "Length of wall"
        Public Const WallHeight As String = "Height of wall"
        Public Const Material As String = "Material of the fitting"
        Public Const ElbowAngle As String = "The angle of the fitting"

        ''' <summary>
        ''' TeeAngle and XYAngle1 to XYAngle3 tie each angle to an end point number, and
        ''' InsertToPipeConnection refers to end point no.0. Their wording follows the same 0-based
        ''' numbering as the Diameter0 to Diameter3 texts.
        ''' </summary>
        Public Const TeeAngle As String = "The angle of the Tee fitting (end point no.1)"
        Public Const XYAngle1 As String = "The first angle of the fitting (end point no.1)"
        Public Const XYAngle2 As String = "The second angle of the fitting (end point no.2)"
        Public Const XYAngle3 As String = "The third angle of the cross fitting (end point no.3)"
        Public Const CanInsertToPipe As String = "Shows that you can insert this fitting to a pipe"
        Public Const InsertToPipeConnection As String = "Shows which end point is the opposite the end point no.0"
        Public Const InsertToPipeSymmetric As String = "Is the fitting symmetrical?"

        Public Const Comment1 As String = "Addition information 1 of the entity"
        Public Const Comment2 As String = "Addition information 2 of the entity"
        Public Const Comment3 As String = "Addition information 3 of the entity"
        Public Const Comment4 As String = "Addition information 4 of the entity"
        Public Const Velocity As String = "Velocity in pipe"
        Public Const PipeLength As String = "Length of pipe"
        Public Const Equivalence As String = "Stuck equivalence of endpoint"
        Public Const NFactor As String = "N-Factor of equipment"
        Public Const KFactor As String = "K-Factor of fitting"
        Public Const v_flow As String = "Flow velocity of pipe"
        Public Const p_s As String = "Pressure lost of water pipe"
        Public Const p_sum As String = "Delta pressure of water pipe"
        Public Const hperd As String = "h/d of soil pipe"
        Public Const gradient As String = "Gradient of soil pipe"

        Public Const LaminatedStructureName As String = "Name of laminated structure"
        Public Const LaminatedStructureU As String = "U value of laminated structure"

        Public Const EmergencyOverflowSystem As String = "Emergency overflow system"

        Public Const HeatingCable As String = "Heating cable"

        Public Const Volume As String = "Volume of the object"
        Public Const Distance1 As String = "Distance 1"
        Public Const Distance2 As String = "Distance 2"
        Public Const StrangN As String = "Strang Number"
    End Class
#End Region

#Region "PropertyPanel"
    ''' <summary>
    ''' Text for the property palette: its title and edit caption, plus two messages, one for an
    ''' empty selection and one for an item that cannot be edited.
    ''' </summary>
    Public Class PropertyPanelLocal
        Public Const PaletteName As String = "PlanPipe Properties"
        Public Const Edit As String = "PlanPipe edit"

        Public Const NoItemSelectedForEdit As String = "No item selected for editing!"
        Public Const NonEditableItem As String = "Item not editable!"
    End Class
#End Region

#Region "UserControl"
    ''' <summary>
    ''' SelectedObject1 is a fixed sentence with no placeholder, while SelectedObjectsMore holds {0}
    ''' for the count. For example, String.Format(SelectedObjectsMore, 3) gives "3 objects
    ''' selected". Keeping the singular as its own text avoids "1 objects selected", which the
    ''' plural form would produce for a count of one.
    ''' </summary>
    Public Class UserControlLocal
        Public Const SelectedObject1 As String = "1 object selected"
        Public Const SelectedObjectsMore As String = "{0} objects selected"
    End Class
#End Region

    ''' <summary>
    ''' Others sits outside any #Region block, unlike the other nested classes, and holds just the
    ''' one lowercase word "used".
    ''' </summary>
    Public Class Others
        Public Const Used As String = "used"
    End Class

End Class
