''' <summary>
''' Keeps the English interface texts for project management, pipe calculation, floor levels,
''' project information and syphonic roof drainage as compile-time string constants, grouped by
''' screen or feature into nested classes. Callers join many of them with runtime values or pass
''' them to a formatter. Trailing spaces, colons, line breaks and {0} placeholders are therefore
''' part of what each text promises. Several classes reuse a member name such as Description with
''' different text, so the qualifying class decides which one a caller gets.
''' </summary>
Public Class Project
    ''' <summary>
    ''' Holds the menu captions, dialog titles, field labels and errors of the project manager
    ''' window. The Mnu and FormText members stay separate constants even where their words
    ''' coincide, so a menu item and its dialog can be translated apart.
    ''' </summary>
    Class ProjectManLocal
        Public Const ProjectManager = "Project manager"
        Public Const ProjectElements = "Project elements"
        Public Const Details = "Details"

        ''' <summary>
        ''' Square brackets let the Visual Basic keyword New serve as a member name, reached as
        ''' ProjectManLocal.[New].
        ''' </summary>
        Public Const [New] = "New..."
        Public Const Open = "Open..."

        Public Const CloseMnu = "Close"
        Public Const OpenMnu = "Open"
        Public Const ConnectFloorsMnu = "Connect floors"
        Public Const OpenReadOnlyMnu = "Open read-only"
        Public Const EditMnu = "Edit"
        Public Const AddSheetMnu = "Add sheet"
        Public Const NewSheetMnu = "New sheet"
        Public Const TransformMnu = "Transform"
        Public Const EditFloorsMnu = "Edit floors"
        Public Const RemoveMnu = "Remove"
        Public Const RenameMnu = "Rename"
        Public Const NewSubsetMnu = "New subset"

        Public Const EditFloorsFormText = "Edit floors"
        Public Const NewSheetFormText = "New sheet"
        Public Const NewSubsetFormText = "New subset"
        Public Const RenameSubsetFormText = "Rename subset"
        Public Const RenameSheetFormText = "Rename sheet"

        Public Const SubsetName = "Subset name"
        Public Const SheetName = "Sheet name"
        Public Const SheetTitle = "Sheet title"
        Public Const SheetNumber = "Number"
        Public Const Description = "Description"

        Public Const FloorsName = "Floors"
        Public Const FloorsDesc = "Floors of the PlanPipe project"

        Public Const DocName = "Documents"
        Public Const DocDesc = "Documents"

        Public Const OpenProjectTitle = "Choose project"
        ''' <summary>
        ''' A file dialog filter is a run of display text and pattern pairs separated by vertical
        ''' bars. An odd number of segments makes the WinForms Filter property throw
        ''' ArgumentException.
        ''' </summary>
        Public Const OpenProjectFilter = "Sheet sets|*.dst"
        Public Const OpenSheetTitle = "Choose drawing"
        Public Const OpenSheetFilter = "Drawing|*.dwg"

        Public Const ErrSSNotInit = "Sheet set manager is not initialized!"
        Public Const ErrSSDBNotInit = "Sheet set database is not initialized!"
        ''' <summary>
        ''' The percent sign is plain text. String.Format leaves it untouched, because only braces
        ''' mark placeholders.
        ''' </summary>
        Public Const ErrCannotLock = "Can not lock project%!"
        Public Const ErrCannotUnlock = "Can not unlock project%!"
        Public Const ErrNameMustValue = "Name must have value!"
        Public Const ErrCannotAddSheet = "Can not add sheet!"
        Public Const ErrCannotOpenProject = "Can not open project!"

        ''' <summary>
        ''' Neither question names the sheet or subset and neither has a placeholder for it.
        ''' </summary>
        Public Const ConfirmRemoveSheet = "Are you sure you want to remove the sheet?"
        Public Const ConfirmRemoveSubSet = "Are you sure you want to remove the subset?"

    End Class

    ''' <summary>
    ''' Holds the messages and labels of the project manager control, prefixed by feature: Calc for
    ''' the pipe calculation, Lami for the layered structure editor and Levels for floor connection
    ''' heights.
    ''' </summary>
    Class projectManagerUserControlLocal
        Public Const _UserCancelled = "Cancelled by user"
        Public Const _DBError = "Database error"
        Public Const _DeleteButton = "Delete"
        Public Const _ValueInput = "Please enter a value!"
        Public Const Calc_OpenPipeError = "Drawing not consistent. Pipe is open."
        ''' <summary>
        ''' Keeps a trailing space after the exclamation mark, and that space carries into any text
        ''' built by appending to it.
        ''' </summary>
        Public Const Calc_CirclePipeError = "Drawing not consistent. Circle! "
        Public Const Calc_Failed = "Cannot find appropriate parameters."
        Public Const Calc_Failed_Family_Change = "Cannot find appropriate parameters. Family change on selected pipe?"
        Public Const Calc_HWTemperature = "Hot water temperature:"
        Public Const Calc_HWDialog = "Input parameter"
        ''' <summary>
        ''' Ends with a colon and a space, so the pipe identifier appended after it reads as a
        ''' separate word.
        ''' </summary>
        Public Const Calc_GradError = "Not appropriate gradient value. Pipe: "
        Public Const Calc_BuildingType = "Building type:"
        Public Const Calc_Failed_Velocity = "Velocity problem"

        ''' <summary>
        ''' Lami_DeleteString has the same text as _DeleteButton but is a separate constant, so
        ''' either can be reworded alone.
        ''' </summary>
        Public Const Lami_Fixedstructure = "Fixed structure"
        Public Const Lami_Lamistructure = "Laminated structure"
        Public Const Lami_Outerpart = "Outer Part"
        Public Const Lami_Innerpart = "Inner Part"
        Public Const Lami_StoreString = "Store"
        Public Const Lami_DeleteString = "Delete"
        Public Const Lami_ModifyString = "Modify"
        Public Const Lami_Parts = "Parts:"
        Public Const Lami_List_Name = "Name"
        Public Const Lami_List_Thickness = "Thickness"
        Public Const Lami_List_Thermalfact = "Thermalfact"
        Public Const Lami_Adjustment = "U Adjustment %:"
        Public Const Lami_Up = "Up"
        Public Const Lami_Down = "Down"
        Public Const Lami_Description = "Description:"
        Public Const Lami_TFactor = "There is no value for thermal factor in database."
        Public Const Lami_AffU = "Required U:"

        ''' <summary>
        ''' Together these texts describe the rules that connection heights must meet, as traced in
        ''' the comments below.
        ''' </summary>
        Public Const Levels_ProjectError As String = "Please create or load a project first!"
        Public Const Levels_DoubleError As String = "Please enter a number!"
        Public Const Levels_FillError As String = "Please enter both heights!"
        Public Const Levels_ConnectHeights As String = "Floor connection heights"
        ''' <summary>
        ''' The wording refuses only a start above the end, for example start 3000 with end 2500.
        ''' Equal start and end heights are not ruled out by it.
        ''' </summary>
        Public Const Levels_GreaterError As String = "Start height cannot be greater than end height!"
        ''' <summary>
        ''' In words, a floor's connection height equals the previous floor's connection height
        ''' minus the previous floor's height. For example, 5000 minus a 3000 floor gives 2000.
        ''' </summary>
        Public Const Levels_ConnectionError As String = "Connection height must equal pre-floor connection height minus pre-floor height!"
        Public Const Levels_MorethenoneError As String = "Only one drawing can contain connection on one floor!"
        ''' <summary>
        ''' At least two floors must carry heights.
        ''' </summary>
        Public Const Levels_LessError As String = "Connection heights must be added to at least two floors!"
        ''' <summary>
        ''' Every floor between the lowest and highest connected floor must be filled. Floors 1 and
        ''' 3 connected with floor 2 left empty breaks this rule.
        ''' </summary>
        Public Const Levels_HoleError As String = "All heights must be filled between bottom and top connected floor!"
        ''' <summary>
        ''' End minus start must equal the floor height. Start 500 with end 3500 fits a 3000 mm
        ''' floor, while end 3400 does not.
        ''' </summary>
        Public Const Levels_SumError As String = "Difference of the two value must equal to floor height!"
        Public Const Levels_Leveltext As String = "Floor"
        Public Const Levels_Starttext As String = "Start"
        Public Const Levels_Endtext As String = "End"
        Public Const Levels_Heighttext As String = "Height"
        ''' <summary>
        ''' Ends with a colon and a space, so the prompt stays separated from whatever follows it on
        ''' the command line.
        ''' </summary>
        Public Const Levels_InsertionPoint As String = "Select insertion point: "
    End Class

    ''' <summary>
    ''' Holds the lines of the project information summary. Entries ending in a space take a value
    ''' appended after them, and those ending in vbNewLine push the next entry onto a fresh line.
    ''' </summary>
    Class ProjManLocal
        ''' <summary>
        ''' vbNewLine is itself a constant, so this concatenation is evaluated at compile time and
        ''' the result is still a Const.
        ''' </summary>
        Public Const NotWeltaVexProject = "This is not a PlanPipe project!" & vbNewLine
        ''' <summary>
        ''' {0} is a composite-format placeholder. String.Format(FloorHeight, 3000) gives "Height:
        ''' 3000 mm" followed by a line break. A literal brace added to this text would have to be
        ''' doubled.
        ''' </summary>
        Public Const FloorHeight = "Height: {0} mm" & vbNewLine
        Public Const Sheet = "Sheet: "
        Public Const Description = "Description: "
        Public Const Filename = "Filename: "
        Public Const Location = "Location: "
        ''' <summary>
        ''' Has the same single placeholder; calling String.Format with no argument for it throws
        ''' FormatException.
        ''' </summary>
        Public Const FileSize = "File size: {0} byte(s)"
        Public Const LastSaved = "Last saved: "
        Public Const Author = "Author: "
        Public Const LastEditedBy = "Last edited by: "

        Public Const Projectname = "Project name: "

        Public Const Winter = "Outdoor desing temperature"
        ''' <summary>
        ''' Takes one argument at {0}. The degree sign is a non-ASCII character, so the source
        ''' file's encoding must be kept when editing.
        ''' </summary>
        Public Const HW = "Hot water temperature: {0} °C"

        Public Const ClientName = "Client name: "
        Public Const ClientAddress = "Client address: "
        Public Const PropertyID = "PropertyID: "
        Public Const SiteAddress = "Site address: "
        Public Const Longitude = "Longitude: "
        Public Const Latitude = "Latitude: "
        Public Const NorthAngle = "Siting: "
        Public Const BType = "Building type: "
        Public Const Slab = "Slab thickness: "
        Public Const Ceiling = "Ceiling height: "
        Public Const Elevetion = "Elevation: "
    End Class


    ''' <summary>
    ''' Holds the labels of the syphonic roof drainage input form.
    ''' </summary>
    Class VacLocal
        Public Const Caption = "Syphonic roof drainage system data"
        Public Const RainStrength = "Rainfall intensity"
        Public Const Y100 = "100year"
        Public Const SlopedRoof = "Sloped roof"
        Public Const EmergencyOverflow = "Calculation of emergency overflow system"
        Public Const RainWTemp = "Rainwater temperature"
        Public Const RiskFactor = "Risk Factor"
        Public Const VerticalBorder = "Vertical borderlength"
        Public Const RoofDrain = "Roof Drain"
        Public Const RoofFix = "Roof Fixing"
    End Class

    ''' <summary>
    ''' Holds the outcome and error messages of the roof drainage network calculation. Each names a
    ''' condition in velocity, pressure, diameter or connection that the sizing could not meet.
    ''' </summary>
    Class VacLocalCalc
        Public Const NoSuccess = "The calculating cannot be performed, details in the drawing"
        Public Const PipeMustBeHorizontal = "The discharge pipe must be horizontal!"
        Public Const OnlyFitting = "There has to be a coupling fitting between drain and pipe!"
        Public Const DBFailure_NoData = "Database error: the pipe family does not belong to the database!"
        Public Const DBFailure_NoExist = "Database error: the pipe cannot be found in the database!"
        ''' <summary>
        ''' The numbered suffixes only separate variants within one family of failures. Each is a
        ''' fixed literal, not a formatted text.
        ''' </summary>
        Public Const VelocityMin1 = "The speed in the pipe is always below the minimum speed, even in the case of the smallest diameter!"
        Public Const VelocityMax1 = "The speed in the pipe is always greater than the maximum speed!"
        Public Const VelocityMinMax1 = "The speed in the pipe is always below the minimum or above the maximum!"
        Public Const PressureFailure1 = "The pressure is too high, the diameter can not be increased further"
        Public Const PressureMin2 = "The speed in the pipe is always below the minimum speed, the size of the pipe can not be changed!"
        Public Const ConnectionFailure = "Connection error"
        Public Const DiaFailure1 = "The pipe diameter close to the roof outlet should be reduced, but it is not possible!"
        Public Const DiaFailure2 = "The pipe diameter close to the roof outlet should be increased, but it is not possible!"
        Public Const PressureFailureCriticalPoint = "Pressure at critical point is too high!"
        Public Const FailureCriticalPoint = "Error! Probably there is a branching at the critical point. Such a network cannot be created!"
        Public Const PressureFailure2 = "Pressure error!"
        ''' <summary>
        ''' ConnFailure3 and ConnFailure7 hold identical text but stay separate constants, so one
        ''' can change without the other.
        ''' </summary>
        Public Const ConnFailure = "It does not fit the diameter of the pipe close to the discharge pipe but it cannot be reduced further!"
        Public Const ConnFailure2 = "It does not fit the diameter of the pipe close to the discharge pipe but it cannot be increased further!"
        Public Const ConnFailure3 = "It does not fit the diameter of the pipe close to the discharge pipe but it cannot be changed!"
        Public Const ConnFailure4 = "It does not fit the diameter of at least one of the pipes close to the roof outlet but it cannot be increased further!"
        Public Const ConnFailure5 = "It does not fit the diameter of the pipe close to the discharge pipe but it cannot be reduced because of pressure!"
        Public Const ConnFailure6 = "It does not fit the diameter of the pipe close to the discharge pipe but it cannot be increased because of velocity!"
        Public Const ConnFailure7 = "It does not fit the diameter of the pipe close to the discharge pipe but it cannot be changed!"
        Public Const VelocityFailure = "The speed in the pipe does not reach the minimum speed but the diameter can not be changed"
        Public Const DiaFailure3 = "Diameter is too small but it cannot be changed"
        Public Const DiaFailure4 = "The diameter can not meet all the requirements!"
        Public Const PressureFailure4 = "The pressure in the pipe is too high in case of any diameter!"
        ''' <summary>
        ''' FixFailure names too high a velocity, FixFailure2 too low a velocity, and FixFailure3
        ''' low velocity alone. All three concern a diameter fixed against change.
        ''' </summary>
        Public Const FixFailure = "The pressure or the velocity in the pipe is too high but the diamater cannot be changed because it is fixed!"
        Public Const FixFailure2 = "The pressure is too high or the velocity is too low in the pipe but the diameter cannot be changed, because it is fixed!"
        Public Const FixFailure3 = "The velocity is too low in the pipe but the diameter cannot be changed, because it is fixed!"
        Public Const VelocityFailure3 = "Because of the pressure limit or the upper speed limit the speed will always be below the minimum!"
        Public Const VelocityFailure4 = "Because of the pressure limit the speed will always be below the minimum!"
        Public Const MustBeCut = "This pipe must be cut"
        ''' <summary>
        ''' This text is a question rather than an error, worded for a yes/no confirmation before
        ''' the network is resized.
        ''' </summary>
        Public Const CalculationWarning = "This operation will resize the selected network. Are you sure you want to continue?"
        Public Const SelectRDNet = "Please choose a rainwater network by clicking on any item in the network!"
        Public Const SelectionFailure_NotRD = "The selected item is not part of a rainwater network!"
        Public Const SelectionFailure_NoSel = "No rainwater item is selected!"
        ''' <summary>
        ''' The 17.4 l/s figure is literal text, not computed, so a different limit needs a manual
        ''' edit here.
        ''' </summary>
        Public Const OverFlowFailure = "Overflow; maximum flow: 17.4 l/s!"
    End Class

    ''' <summary>
    ''' Holds the column and row headers of the roof drainage result table. Flow carries its unit in
    ''' brackets, and Flowwithoutls has the same word without it.
    ''' </summary>
    Class VacLocalCalcTable
        Public Const RD_Type = "Roof outlet - Type"
        Public Const Name = "Name"
        Public Const Flowwithoutls = "Flow"
        Public Const SerialNumer = "Serial number"
        Public Const Flow = "Flow [l/s]"
        Public Const Velocity = "Velocity [m/s]"
        Public Const LengthTill = "Length to discharge"
        Public Const Height = "Height [m]"
        ''' <summary>
        ''' Labels the pressure columns. Pressuredrop2 repeats the text of PressureDrop as a
        ''' constant of its own.
        ''' </summary>
        Public Const PressureAvail = "Available"
        Public Const PressureLoss = "Well loss"
        Public Const PressureDrop = "Pressure drop"
        Public Const PressureRemai = "Residual pressure"
        Public Const AtInlet = "(at the inlet)"
        Public Const VacCheck = "Vacuum Check"
        Public Const BiggestDiff = "Largest difference:"
        Public Const PipeFitting = "Pipe / Fitting"
        Public Const KFactorCalc = "Kfactor calculated"
        Public Const PressureActual = "Actual pressure (from roof outlet)"
        Public Const HeightDiff = "Height difference"
        ''' <summary>
        ''' Begins with a space, so HeightDiff &amp; FromDischarge gives "Height difference (from
        ''' discharge)".
        ''' </summary>
        Public Const FromDischarge = " (from discharge)"
        Public Const Pressuredrop2 = "Pressure drop"
        Public Const Pressurediff = "Pressure difference"
        Public Const Discharge = "Discharge"
        Public Const fail1 = "Too high pressure drop of system!"
        Public Const fail2 = "Too much vacuum!"
    End Class


    ''' <summary>
    ''' Holds the material list window texts: selection helpers, list titles, and category names for
    ''' fittings, brackets, welding and insulation.
    ''' </summary>
    Class VacLocalCollect
        ''' <summary>
        ''' The angle brackets are plain characters here, but they would need escaping if the text
        ''' were put into HTML or XML.
        ''' </summary>
        Public Const Noname = "<No name>"
        Public Const Allon = "Check all"
        Public Const Alloff = "Check none"
        Public Const CollectionListPartArea = "Partial material list to the selected area"
        Public Const SystemsBy = "Grouped by systems"
        Public Const CollectionListPartSys = "Partial material list only for these subsystems:"
        Public Const CollFull = "Full material list"
        Public Const CollRain = "Rainwater material list"
        Public Const EFitting = "Electrofitting"
        Public Const ECup = "Electrofusion coupling"
        Public Const Fixing = "Bracket"
        Public Const PipeFix = "Fixed-point bracket"
        Public Const SteelFixing = "Steel bracket"
        Public Const PipeHoldSimple = "Simple bracket"
        Public Const MInfo = "Installation information"
        Public Const WeldCount = "Number of welds"
        Public Const PEWeld = "PE-HD welding Ø"
        Public Const TIso = "Insulation"
        Public Const TIsoSumArea = "Insulation area"
        Public Const Couplings = "Reducer / Coupling"
    End Class

    ''' <summary>
    ''' Holds the descriptions of mounting and roof outlet accessories in material lists. Sizes and
    ''' thread marks such as M10 or DN75 are part of the text.
    ''' </summary>
    Class VacLocalCollectElements
        Public Const MPC2830 = "MPC mounting rails 28/30 6M"
        Public Const MPC3840 = "MPC mounting rails 38/40 6M"
        Public Const MR2830 = "Mounting rails connection elements 27/18 + 28/30"
        Public Const MR3840 = "Mounting rails connection elements 38/40 + 40/60"
        Public Const ThreadedRods = "Threaded rods galvanized steel M10/1000"
        Public Const SuspensionElement2830 = "Suspension elements 28/30 M10"
        Public Const SuspensionElement3840 = "Suspension elements 38/40 M10"
        Public Const PennyWashers = "Galvanized Washers 10.5X36X2 MM"
        Public Const VHolder = "V-holder M10"
        Public Const HexaBolt = "Hexagonal bolts M8x100 5.6"
        Public Const HexagonalNutsM10 = "Hexagonal nuts M10"
        Public Const HexagonalNutsM8 = "Hexagonal nuts M8"
        Public Const WedgeAnchors = "Concrete plug"
        Public Const VDPL_BITUMEN = "galvanized steel clamping-flange sealing collar For bitumen waterproofing, DN75"
        Public Const VDPL_VBC75 = "galvanized steel clamping-flange sealing collar For vapor barrier waterproofing, DN75"
        Public Const VDPL_DN75 = "clamping-flange roof drain head, DN75"
        Public Const VDPL_DN75_PVC = "PVC sealing-collar roof drain head, DN75"
        Public Const VDPL_DN75_FPO = "FPO sealing-collar roof drain head, DN75"
        ''' <summary>
        ''' Starts with a space, so appending it directly to another text leaves exactly one space
        ''' between them.
        ''' </summary>
        Public Const VDHM_HE = " self-regulating heating cable, 230 V / 10 W"
    End Class
    ''' <summary>
    ''' Holds the texts of the roof outlet parameter dialog.
    ''' </summary>
    Class VacLocalLabel
        Public Const Title = "Roof outlet parameters"
        Public Const RoofRunoff = "Roof runoff factor"
        ''' <summary>
        ''' Both messages list the same twelve values as fixed literal text. The list is not built
        ''' from any accepted set, so a change must be made in both lines.
        ''' </summary>
        Public Const WrongFormat = "Wrong format! Available values: 40, 50, 56, 63, 75, 90, 110, 125,160, 200, 250, 315"
        Public Const WrongValue = "Wrong value! Available values: 40, 50, 56, 63, 75, 90, 110, 125,160, 200, 250, 315"
    End Class


End Class
