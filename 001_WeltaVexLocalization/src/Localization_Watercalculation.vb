''' <summary>
''' Holds the texts of the water and heating calculations: failure messages for network checks,
''' labels for pipe data and material lists, selection prompts and status lines. Top-level constants
''' mostly share the WC_ prefix. Four nested classes group the heating-parameter, check-command,
''' database-write and drawing-replacement texts, read as
''' Localization_Watercalculation.HeatingLocal.HC_Title and so on. Texts with {0} and {1} are
''' composite formats for String.Format, while others end or start with a space so a value can be
''' joined to them. The closing enum ties short names to fixed integers.
''' </summary>
Public Class Localization_Watercalculation
  Public Const WC_ObjectNotConnectedMain As String = "Not connected objects found. Please check:"
  Public Const WC_ObjectNotConnectedMainTitle As String = "Check error"
  Public Const WC_ObjectNotConnected As String = "Not connected object!"
  ''' <summary>
  ''' The start-point failures differ by system: public connection, hot-water start, or heating
  ''' start.
  ''' </summary>
  Public Const WC_NoPC As String = "FAILED! Public connection not found!"
  Public Const WC_NoPC_Hot As String = "FAILED! Hot startpoint (public connection or waterheater) not found!"
  Public Const WC_NoPC_HS As String = "FAILED! Heating startpoint (furnace) not found!"
  Public Const WC_NoCirc As String = "Failed! Couldn't find the elements of the circulation system!"

  ''' <summary>
  ''' This ends with a space so a reason can be appended. WriteDbLocal.WC_Fail is a separate
  ''' constant with no trailing space, and inside WriteDbLocal the unqualified name resolves to that
  ''' nested one.
  ''' </summary>
  Public Const WC_Fail As String = "Failed! "
  Public Const WC_Fail_Loop As String = "Failed! Loop!"
  ''' <summary>
  ''' Ends in "Handle: " so the handle value can be appended directly after it.
  ''' </summary>
  Public Const WC_Fail_Wrapper As String = "Failed! Handle doesn't return with a wrapper! Handle: "
  Public Const WC_Fail_Hot_NotAppEqu As String = "Failed! Not an appropriate starting equipment for hot water!"
  ''' <summary>
  ''' The hot-water failures imply an order: cold water must be calculated first, and the hot start
  ''' must be suitable equipment.
  ''' </summary>
  Public Const WC_Fail_Hot_NotAppEquPress As String = "Failed! You must calculate cold water first!"
  Public Const WC_ObjectUnknown As String = "Unknown object!"
  Public Const WC_ObjectMoreManifold As String = "More than one starting point (manifold)!"
  Public Const WC_Fail_HS_FURNACECONNS As String = "Failed! Furnace connections not correct!"
  'Commands.vb label
  Public Const WC_Labeling As String = "Labeling"
  ''' <summary>
  ''' Letter size must be greater than zero, so 2.5 satisfies it and 0 does not.
  ''' </summary>
  Public Const WC_LetterSize As String = "Letter Size must be greater than 0!"
  Public Const WC_Warning As String = "Warning"

  ''' <summary>
  ''' WC_PSum is the pressure difference accumulated up to the selected section, as opposed to WC_P,
  ''' which is plain pressure loss.
  ''' </summary>
  Public Const WC_PipeDiameter As String = "Pipe diameter"
  Public Const WC_PipeType As String = "Pipe type"
  Public Const WC_VFlow As String = "Flow velocity"
  Public Const WC_P As String = "Pressure loss"
  Public Const WC_PSum As String = "Delta pressure till the selected section"
  Public Const WC_IThickness As String = "Insulation thickness"
  Public Const WC_IType As String = "Insulation type"
  Public Const WC_Grad As String = "Gradient"
  Public Const WC_hpd As String = "h/d"
  Public Const WC_MainParam As String = "Main parameters"
  Public Const WC_HWParam As String = "Hot water parameters"
  Public Const WC_SParam As String = "Soil parameters"
  Public Const WC_OParam As String = "Other parameters"
  Public Const WC_LetterSizeInput As String = "Letter size:"
  'M_M.vb labels
  Public Const WC_M_Title As String = "Material collection"
  Public Const WC_M_Fiber As String = "Fiber"
  Public Const WC_M_Roll As String = "Roll"
  Public Const WC_M_Qwestion As String = "Primary unit of pipes"
  'M_T_Material_TypeId
  Public Const WC_Material_Fittings_Elbow As String = "Elbow"
  Public Const WC_Material_Fittings_Tee As String = "Tee"
  Public Const WC_Material_Fittings_Wallpiece As String = "Wallpiece"
  Public Const WC_Material_Fittings_Coupling As String = "Coupling"
  Public Const WC_Material_Fittings_Cross As String = "Cross"
  Public Const WC_Material_Fittings_Plug As String = "Plug"
  Public Const WC_Material_Fittings_Other As String = "Special fittings"
  'M_T_Material_Families
  Public Const WC_Material_Pipes As String = "Pipes"
  Public Const WC_Material_FHPipes As String = "Floorheating pipes"
  Public Const WC_Material_Industrial_FHPipes As String = "Industrial floorheating pipes"
  Public Const WC_Material_Industrial_Soil As String = "Soil heating"
  Public Const WC_Material_Industrial_Soil_FHPipes As String = "Soil heating pipes"
  Public Const WC_Material_Industrial_Soil_FHPipes_HeatedArea As String = "Heated area"
  Public Const WC_Material_Industrial_Soil_FHPipes_BaseLine As String = "Base line"
  Public Const WC_Material_Industrial_Soil_FH_Fittings As String = "Soil heating fittings"
  Public Const WC_Material_FHFittings As String = "Floorheating fittings"
  Public Const WC_Material_Fittings As String = "Fittings"
  'M_T_Single
  Public Const WC_Material_TID As String = "Type ID"
  Public Const WC_Material_LengthUnit As String = "Unit pipelength m"
  Public Const WC_Material_LengthReal As String = "Real pipelength"
  Public Const WC_Material_FLength As String = "Full Length"
  ''' <summary>
  ''' Starts with an underscore so it reads as a suffix: "Pipes" &amp; WC_Material_material gives
  ''' "Pipes_material".
  ''' </summary>
  Public Const WC_Material_material As String = "_material"
  'M_T_Collect
  Public Const WC_Material_ListReady As String = "List ({0}) ready"
  Public Const WC_Material_ColObj As String = "Collecting drawing objects..."
  'Query.vb
  Public Const WC_Query_Place As String = "Select the position of the label:"
  ''' <summary>
  ''' The count messages start with a space so a number can lead. 1 &amp; WC_Query_point gives "1
  ''' point selected.", and 3 &amp; WC_Query_objsel gives "3 objects selected.".
  ''' </summary>
  Public Const WC_Query_point As String = " point selected."
  Public Const WC_Query_Object As String = "Select object:"
  Public Const WC_Query_objsel As String = " objects selected."
  Public Const WC_Query_notobjsel As String = " inappropriate objects selected."
  'P_Datalista
  Public Const WC_PipeList As String = "Pipe data listing..."

  'GridClass_BOQ
  Public Const Fork As String = "Not obvious connecting floor heating object! (Fork in grid?)"
  Public Const WrongEquipment As String = "Not obvious connecting floor heating object! (Wrong equipment connected?)"


  'WC_HEATINGCALC_Check
  Public Const MissingParams As String = "Missing parameters. Please, specify these parameters in Project Manager:"

  'HeatingFunctions.vb
  Public Const TempMustBeGTOut As String = "Temperature value must be greater than outer temperature value!"

  ' *********************************************************************************************************************
  ' *   LOCALIZATION: HEATING PARAMETERS CALCULATION                                                                    *
  ' *********************************************************************************************************************
  Public Class HeatingLocal
    ''' <summary>
    ''' The HC_ texts and WhichFixed end in a colon and a space so a value can follow. FForw and
    ''' FBacw are the plain words Supply and Return.
    ''' </summary>
    Public Const HC_Title As String = "Heating parameters"
    Public Const HC_Velocity As String = "Calculating velocity: "
    Public Const HC_Forw As String = "Supply heating temperature: "
    Public Const HC_Bacw As String = "Return heating temperature: "
    Public Const HC_Pres As String = "Calculated heating pressure drop: "
    Public Const TooLow As String = "Too low value!"
    Public Const WhichFixed As String = "Fixed direction: "
    Public Const FForw As String = "Supply"
    Public Const FBacw As String = "Return"
    Public Const WTemp As String = "Water temperature"
  End Class


  ' *********************************************************************************************************************
  ' *   LOCALIZATION: CHECK COMMANDS                                                                                    *
  ' *********************************************************************************************************************
  Public Class CommandsLocal
    ''' <summary>
    ''' WC_Info takes two values: String.Format(WC_Info, 2, 5) gives "Found: 2 network(s). Checked:
    ''' 5.".
    ''' </summary>
    Public Const WC_Ready As String = "Some errors found."
    Public Const WC_ReadyOK As String = "No errors found."
    Public Const WC_Info As String = "Found: {0} network(s). Checked: {1}."
  End Class


  ' *********************************************************************************************************************
  ' *   LOCALIZATION: Write_DB                                                                                          *
  ' *********************************************************************************************************************
  Public Class WriteDbLocal
    ''' <summary>
    ''' WC_FittingResizeFail ends with a colon and a space so the broken connections can be listed
    ''' after it. The ReSizing entries each name a separate reason a resize can fail.
    ''' </summary>
    Public Const WC_FittingResizeFail As String = "Fittings resizing failed. Some connections must be broken: "
    Public Const WC_InsertFail As String = "Insert failed"
    Public Const WC_Fail As String = "Failed"
    Public Const WC_ReSizingFail As String = "Resizing failed"
    Public Const WC_ReSizingFailMoreF As String = "Cannot resize connected fittings"
    Public Const WC_ReSizingNotF As String = "Cannot find fitting that fits"
    Public Const WC_ReSizingNotI As String = "Cannot insert new fitting. Not enough space?"
    Public Const WC_ReSizingNotC As String = "Cannot insert coupling. Not enough space or no coupling fits?"
    Public Const WC_RadiNotC As String = "Radiator adjustment not possible"
    ''' <summary>
    ''' String.Format(WC_RadiNotC2, 3) gives "3 radiator(s) cannot be adjusted".
    ''' </summary>
    Public Const WC_RadiNotC2 As String = "{0} radiator(s) cannot be adjusted"
    Public Const WC_RadiSmall As String = "Valve too small"
  End Class


  ' *********************************************************************************************************************
  ' *   LOCALIZATION: DocumentReplacer                                                                                  *
  ' *********************************************************************************************************************
  Public Class DocumentReplacer
    Public Const WC_OutFail As String = "Bad outer connection between drawings"
  End Class

  ''' <summary>
  ''' The values are fixed, are not in declaration order, and leave 6 and 7 unused. [Enum].GetValues
  ''' lists them by value: _cw, _hw, _he, _h, _ci, _so, _rd. Casting 6 gives an undeclared value
  ''' whose ToString is "6", while casting 8 gives _rd.
  ''' </summary>
  Public Enum NameBySystemProp
    _cw = 0
    _hw = 1
    _so = 5
    _ci = 4
    _h = 3
    _he = 2
    _rd = 8
  End Enum

End Class
