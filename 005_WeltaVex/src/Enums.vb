' Codes the plug-in compares with catalogue ids and system numbers by name. The system numbers are
' those of PipeSys and WrapperCache (0 cold water, 1 hot water, 2 heating supply, 8 rain drainage,
' 102 rooms, 201 roofs); the others are ids of the catalogue tables named beside them.

''' <summary>
''' Water pipe systems that run in the slab (PipeSys.Cold and PipeSys.Hot).
''' </summary>
Public Enum TemperatureType
    ColdWater = 0
    WarmWater = 1
End Enum

''' <summary>
''' Ids of the roomtype table.
''' </summary>
Public Enum RoomTypeEnum
    BathRoom = 3
End Enum

''' <summary>
''' Ids of the zonetype table.
''' </summary>
Public Enum ZoneTypeEnum
    WetZone = 1
End Enum

''' <summary>
''' Ids of the fixingmode table; 0 is no fixing mode.
''' </summary>
Public Enum eFloorHeatingFixingMode
    NotSpecified = 0
End Enum

''' <summary>
''' Ids of the placingmode table: pipes laid by the metre (serpentine) or on plates (spiral).
''' </summary>
Public Enum PlacingModes
    METER = 1
    PLATE = 2
End Enum

''' <summary>
''' Ids of the connectivity table.
''' </summary>
Public Enum ConnectionTypes
    EquipmentToPipeSystem = 0
End Enum

''' <summary>
''' System of an equipment connection not yet joined to a pipe system.
''' </summary>
Public Enum EquipmentSystemEnum
    Undefined = -1
End Enum

''' <summary>
''' Ids of the pipefamily table.
''' </summary>
Public Enum ComponentFamily
    gaspipemonoabsz = 7
End Enum

''' <summary>
''' System numbers as the system combo boxes give them.
''' </summary>
Public Enum Systems
    Heating = 2
End Enum

Namespace Database

    ''' <summary>
    ''' System numbers whose layers hold drawing aids.
    ''' </summary>
    Public Enum LayerEnum
        HydraulicNodeBlock = 8
    End Enum

End Namespace

Namespace Drawing

    Public NotInheritable Class Layer

        ''' <summary>
        ''' System numbers of the room and roof layers (WrapperCache.ROOM_SYSTEM, ROOF_SYSTEM).
        ''' </summary>
        Public Enum GroupEnum
            Room = 102
            Roof = 201
        End Enum

        Private Sub New()
        End Sub

    End Class

End Namespace
