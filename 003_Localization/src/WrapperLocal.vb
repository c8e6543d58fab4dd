' Holds compile-time text constants for object properties, property categories, error messages and
' a property panel, grouped in nested classes that callers reach as WrapperLocal.ClassName.Member
' without an instance. Name and Description run largely in parallel, pairing a short label with a
' longer text under the same member name. ErrorLocal and UserControlLocal include composite-format
' placeholders that callers fill through String.Format. Option Compare Text would make string
' comparisons here case-insensitive, though the file compares nothing. Because every value is
' Const, calling code holds a compiled copy and sees edits only after it is rebuilt.
Option Compare Text

Imports System.Resources

Public Class WrapperLocal

#Region "Category"
    ''' <summary>
    ''' Category texts sit in their own class, apart from the per-property Name and Description
    ''' texts, so a category heading can change without touching any property label.
    ''' </summary>
    Public Class Category

        Public Const Commercial As String = "Kereskedelmi adatok"
        Public Const Geometry As String = "Geometria"
        Public Const Room As String = "Helyiség"
        Public Const Connection As String = "Kapcsolatok"
        Public Const Others As String = "Egyéb"
        Public Const Comments As String = "Megjegyzések"

        Public Const Physical As String = "Fizikai"
    End Class
#End Region

    ''' <summary>
    ''' The messages here are plain text except ObjectNotFound, which takes a format argument. The
    ''' checks they describe are made by the code that reports them.
    ''' </summary>
    Public Class ErrorLocal
        Public Const BlockTableAlreadyExists As String = "BlokkTáblaRekord már létezik!"
        Public Const CannotGetBlocktableRecord As String = "Blokktábla rekord nem elérhető!"
        ''' <summary>
        ''' {0:G} is a composite-format placeholder, so this text must go through String.Format with
        ''' one argument. For an integer, G is the general format, so passing 42 gives "A 42
        ''' típusazonosítójú elem nem található az adatbázisban!". For an Enum value, G gives the
        ''' member name, or the number when no member matches. Any literal brace added to this text
        ''' must be written as {{ or }}, or String.Format throws FormatException.
        ''' </summary>
        Public Const ObjectNotFound As String = "A {0:G} típusazonosítójú elem nem található az adatbázisban!"
        ''' <summary>
        ''' The three MustHaveValue texts carry no placeholder, so they can be shown as they are
        ''' without formatting.
        ''' </summary>
        Public Const WrapperMustHaveValue As String = "Burkolónak értékkel kell rendelkeznie!"
        Public Const DatabaseMustHaveValue As String = "Az adatbázisnak értékkel kell rendelkeznie!"
        Public Const TransactionMustHaveValue As String = "A tranzakciónak értékkel kell rendelkeznie!"
        ''' <summary>
        ''' CanNotRotate, CanNotMirror and CanNotMove share one sentence pattern and differ only in
        ''' the verb, so a wording change to one usually belongs in all three.
        ''' </summary>
        Public Const CanNotRotate As String = "Az objektumok nem forgathatók!"
        Public Const CanNotMirror As String = "Az objektumok nem tükröthetők!"
        Public Const CanNotMove As String = "Az objektumok nem mozgathatók!"
    End Class


#Region "Name of class props"
    ''' <summary>
    ''' Name and Description share many member names, so a property can read Name.X for its short
    ''' label and Description.X for its longer text. The pairing exists only through matching names,
    ''' and some members appear on one side only: HeatLoad, HeatSupplyTemp and the Cool...Temp
    ''' entries exist only in Name, while ZAngle, RoomHeight, WallLength and WallHeight exist only
    ''' in Description.
    ''' </summary>
    Public Class Name

        Public Const HeatLoad As String = "Hőterhelés"
        Public Const Walls As String = "Falak"
        Public Const Openings As String = "Nyílások"
        Public Const Distance As String = "Távolság"
        Public Const PlacingMode As String = "Lehelyezési mód"
        ''' <summary>
        ''' SupplyTemp and ReturnTemp carry no heating or cooling qualifier, while the four members
        ''' below add one in parentheses; the plain pair is the only one with a counterpart in
        ''' Description.
        ''' </summary>
        Public Const SupplyTemp As String = "Előremenő víz hőmérséklete"
        Public Const ReturnTemp As String = "Visszatérő víz hőmérséklete"
        Public Const HeatSupplyTemp As String = "Előremenő víz hőmérséklete (fűtés)"
        Public Const HeatReturnTemp As String = "Visszatérő víz hőmérséklete (fűtés)"
        Public Const CoolSupplyTemp As String = "Előremenő víz hőmérséklete (hűtés)"
        Public Const CoolReturnTemp As String = "Visszatérő víz hőmérséklete (hűtés)"
        Public Const ThermalFact As String = "Hőmérséklet tényező"
        Public Const PipeType As String = "Cső típusa"
        Public Const PipeLength As String = "Cső hossza"
        Public Const PipeDiameter As String = "Cső átmérője"
        Public Const PressureDrop As String = "Nyomásesés"
        Public Const Connections As String = "Kapcsolatok"
        Public Const TymeFactor As String = "Idő tényező"
        Public Const Temperature As String = "Hőmérséklet"
        Public Const OuterTemperature As String = "Külső hőmérséklet"
        Public Const SunHeatingPower As String = "Benapozás"

        Public Const ItemName As String = "Név"
        Public Const RoomType As String = "Helyiségtípus"
        Public Const OtherPower As String = "Egyéb teljesítmény"
        Public Const Floor As String = "Padló"
        Public Const Roof As String = "Tető"
        Public Const Filtration As String = "Légcsere"
        Public Const FiltrationValue As String = "Légcsere érték"
        Public Const Area As String = "Terület"
        Public Const WaterQty As String = "Megadott vízmennyiség"
        Public Const HeatingPower As String = "Hőszükséglet"
        Public Const HeatedPower As String = "Kifűtött összteljesítmény"
        Public Const HeatingRequirementPerArea As String = "Hőszükséglet/terület"
        Public Const HeatingPowerPerArea As String = "Fűtési teljesítmény/terület"
        ''' <summary>
        ''' FullHeatingPower ends with a unit and a colon, unlike its neighbours, so it reads as a
        ''' field caption rather than a column or property name.
        ''' </summary>
        Public Const FullHeatingPower As String = "Teljes hőszükséglet (W):"
        Public Const Heaters As String = "Fűtőelemek"
        Public Const Generated As String = "Generált"

        Public Const IsLaminated As String = "Réteges szerkezet?"
        Public Const LaminatedType As String = "Réteg típusa"
        Public Const AdjustmentFactor As String = "Korrekciós tényező"
        Public Const LaminatedDescription As String = "Leírás"

        Public Const Number As String = "Sorszám"
        Public Const Position As String = "Pozíció"
        Public Const Normal As String = "Normális"
        Public Const Rotation As String = "Forgatás"

        Public Const TypeId As String = "Típuskód"
        Public Const TypeName As String = "Típusnév"
        Public Const Family As String = "Típuscsalád"
        ''' <summary>
        ''' Inside this class, the member System shadows the System namespace, so any code added
        ''' here must write Global.System to reach the framework.
        ''' </summary>
        Public Const System As String = "Rendszer"
        Public Const Pressure As String = "Nyomás"
        Public Const ZoneType As String = "Zóna típusa"

        ''' <summary>
        ''' Labels in Name carry their unit in brackets, while the matching Description texts leave
        ''' it out. For example, Name.Diameter is "Átmérő [mm]" but Description.Diameter is "Elem
        ''' átmérője", so a change of unit only needs updating on the Name side.
        ''' </summary>
        Public Const Diameter As String = "Átmérő [mm]"
        Public Const InnerDiameter As String = "Belső átmérő [mm]"
        Public Const OuterDiameter As String = "Külső átmérő [mm]"
        Public Const Fixed As String = "Rögzített"
        Public Const FixingMode As String = "Rögzítési mód"
        ''' <summary>
        ''' The numbered Diameter, Length and Connectivity series run from 0 to 3, while Height runs
        ''' only from 0 to 1. The index matches the "n ssz. kapcsolat" wording in Description:
        ''' Name.Diameter2 "Átmérő2 [mm]" pairs with Description.Diameter2 "2 ssz. kapcsolat
        ''' átmérője".
        ''' </summary>
        Public Const Diameter0 As String = "Átmérő0 [mm]"
        Public Const Diameter1 As String = "Átmérő1 [mm]"
        Public Const Diameter2 As String = "Átmérő2 [mm]"
        Public Const Diameter3 As String = "Átmérő3 [mm]"
        Public Const Length0 As String = "Hossz0 [mm]"
        Public Const Length1 As String = "Hossz1 [mm]"
        Public Const Length2 As String = "Hossz2 [mm]"
        Public Const Length3 As String = "Hossz3 [mm]"
        Public Const Connectivity As String = "Kapcsolódás"
        Public Const Connectivity0 As String = "Kapcsolódás0"
        Public Const Connectivity1 As String = "Kapcsolódás1"
        Public Const Connectivity2 As String = "Kapcsolódás2"
        Public Const Connectivity3 As String = "Kapcsolódás3"
        Public Const Width As String = "Szélesség"
        Public Const Height As String = "Magasság"
        Public Const Height0 As String = "Magasság0"
        Public Const Height1 As String = "Magasság1"

        ''' <summary>
        ''' U and LaminatedStructureU hold the same text here; Description gives them different
        ''' texts, so only the longer descriptions tell the two apart.
        ''' </summary>
        Public Const U As String = "U"

        Public Const RoomName As String = "Helyiség név"
        Public Const RoomNumber As String = "Helyiség szám"
        Public Const MaxVelocity As String = "Max. sebesség [m/s]"
        Public Const isHeight As String = "Csatlakozás magassága megadható"
        Public Const ConnHeight As String = "Csatlakozás magassága [mm]"

        Public Const LowPosition As String = "Alsó pozíció [mm]"
        Public Const HighPosition As String = "Felső pozíció [mm]"

        Public Const Material As String = "Anyag"
        ''' <summary>
        ''' Angle, Angle2 and Angle3 have no same-named partners in Description, which uses
        ''' ElbowAngle, TeeAngle and XYAngle1 to XYAngle3 instead, so these labels cannot be paired
        ''' with their descriptions by name.
        ''' </summary>
        Public Const Angle As String = "Szög [°]"
        Public Const Angle2 As String = "Szög2 [°]"
        Public Const Angle3 As String = "Szög3 [°]"
        Public Const CanInsertToPipe As String = "Csőbe illeszthető"
        Public Const InsertToPipeConnection As String = "Ellentétes kapcsolat"
        Public Const InsertToPipeSymmetric As String = "Szimmetrikus"
        Public Const Comment1 As String = "Megjegyzés1"
        Public Const Comment2 As String = "Megjegyzés2"
        Public Const Comment3 As String = "Megjegyzés3"
        Public Const Comment4 As String = "Megjegyzés4"

        Public Const ConnectType As String = "Kapcsolódás típusa"
        Public Const Valve1 As String = "Szelep 1"
        Public Const Valve2 As String = "Szelep 2"
        Public Const PressureDrop1 As String = "Nyomásveszteség 1"
        Public Const PressureDrop2 As String = "Nyomásveszteség 2"
        Public Const ValvePosition As String = "Szelep pozíció"
        Public Const Length As String = "Hossz [mm]"

        ''' <summary>
        ''' Velocity is labelled with a volume-flow unit, [l/s], while v_flow below carries a speed
        ''' unit, [m/s], so the two must not be swapped when a label is chosen.
        ''' </summary>
        Public Const Velocity As String = "Térfogatáram [l/s]"
        ''' <summary>
        ''' Equivalence and NFactor hold identical text here, but Description gives each its own
        ''' wording.
        ''' </summary>
        Public Const Equivalence As String = "Csapoló egyenérték"
        Public Const NFactor As String = "Csapoló egyenérték"
        Public Const NFactorWater As String = "Vizes csapoló egyenérték"
        Public Const KFactor As String = "Zeta"
        Public Const v_flow As String = "Áramlási sebesség [m/s]"
        Public Const p_s As String = "Súrlódási nyomásveszteség [Pa]"
        Public Const p_sum As String = "Alaki+súrlódási nyomásveszteség [Pa]"
        Public Const hperd As String = "h/d"
        Public Const gradient As String = "Lejtés [°/°°]"

        Public Const LaminatedStructureName As String = "Réteges szerkezet neve"
        Public Const LaminatedStructureU As String = "U"

        Public Const Volume As String = "Térfogat"

        Public Const Distance1 As String = "Távolság 1"
        Public Const Distance2 As String = "Távolság 2"

        Public Const StrangN As String = "Strang sorszám"

        Public Const FHMixing As String = "Keverőegység"
        Public Const FHMBox As String = "Doboz"

        Public Const Runoff As String = "Lefolyási tényező"
        Public Const Rooftype As String = "Tető típus"
        Public Const Fictive As String = "Fiktív"
        Public Const RoofDrainCount As String = "Tetőösszefolyók száma"
        Public Const RoofDrains As String = "Tetőösszefolyók"
        Public Const EmergencyOverflowSystem As String = "Vésztúlfolyó rendszer"

        ''' <summary>
        ''' UsedPressure, like the Roof... and Runoff entries, exists only in Name and has no
        ''' Description partner.
        ''' </summary>
        Public Const UsedPressure As String = "Rendszerellenállás [Pa]"

        Public Const Furnace_furnace As String = "Kazán"
    End Class
#End Region

#Region "Description of class props"

    ''' <summary>
    ''' Member names follow Name where a pair exists, so adding a property usually means adding one
    ''' entry in each class under the same identifier.
    ''' </summary>
    Public Class Description
        Public Const Connections As String = "Kapcsolódó elemek"
        Public Const Walls As String = "Falak"
        Public Const Distance As String = "Távolság"
        Public Const PlacingMode As String = "Lehelyezési mód"
        Public Const SupplyTemp As String = "Előremenő víz hőmérséklete"
        Public Const ReturnTemp As String = "Visszatérő víz hőmérséklete"
        Public Const ThermalFact As String = "Hőmérséklet tényező"
        Public Const PipeType As String = "Cső típusa"
        Public Const PipeDiameter As String = "Cső átmérője"
        Public Const PressureDrop As String = "Nyomásesés"
        Public Const TymeFactor As String = "Idő tényező"
        Public Const Temperature As String = "Hőmérséklet"
        Public Const OuterTemperature As String = "Külső hőmérséklet"
        Public Const SunHeatingPower As String = "Benapozás"
        Public Const RoomName As String = "Helyiség név"
        Public Const RoomNumber As String = "Helyiség szám"
        Public Const MaxVelocity As String = "Max. sebesség"
        Public Const isHeight As String = "Csatlakozás magassága megadható"
        Public Const ConnHeight As String = "Csatlakozás magassága"

        ''' <summary>
        ''' Inside this class, the member Name shadows the sibling class WrapperLocal.Name, so code
        ''' written here must qualify that class to reach it. The member System shadows the
        ''' namespace in the same way.
        ''' </summary>
        Public Const Name As String = "Megnevezés"
        Public Const RoomType As String = "Helyiség típus"
        Public Const RoomHeight As String = "Helyiség magasság"
        Public Const OtherPower As String = "Egyéb teljesítmény"
        Public Const Floor As String = "Padló"
        Public Const Roof As String = "Tető"
        Public Const Filtration As String = "Légcsere"
        Public Const FiltrationValue As String = "Légcsere érték"
        Public Const Area As String = "Terület"
        Public Const WaterQty As String = "Megadott vízmennyiség"
        Public Const HeatingPower As String = "Hőszükséglet"
        Public Const HeatedPower As String = "Kifűtött összteljesítmény"
        Public Const HeatingPowerPerArea As String = "Fűtési teljesítmény/terület"
        Public Const Heaters As String = "Fűtőelemek"
        Public Const Generated As String = "Generált, nem a felhasználó által létrehozott"

        Public Const IsLaminated As String = "Réteges szerkezet?"
        Public Const LaminatedType As String = "Fal réteg típusa"
        Public Const AdjustmentFactor As String = "Fal korrekciós tényezője"
        Public Const LaminatedDescription As String = "Réteges szerkezet leírása"

        Public Const Number As String = "Elem sorszáma"
        Public Const Position As String = "Elem poziciója"
        Public Const Normal As String = "Elem normál vektora"
        Public Const Rotation As String = "Normál vektor körüli elforgatás"
        Public Const ZAngle As String = "Z-Tengely körüli elforgatás"

        Public Const TypeId As String = "Elem típuskódja"
        Public Const TypeName As String = "Elem típusneve"
        Public Const Family As String = "Elem Családja"
        Public Const System As String = "Elem Rendszere"
        Public Const Pressure As String = "Elem Nyomása"

        Public Const Diameter As String = "Elem átmérője"
        Public Const InnerDiameter As String = "Elem belső átmérője"
        Public Const OuterDiameter As String = "Elem külső átmérője"
        ''' <summary>
        ''' FixedDiameter here and Name.Fixed are paired in meaning only; their member names differ,
        ''' so name-based lookups do not connect them.
        ''' </summary>
        Public Const FixedDiameter As String = "Az objektum átmérője rögzítve van"

        Public Const FixingMode As String = "Rögzítési mód"
        Public Const Diameter0 As String = "0 ssz. kapcsolat átmérője"
        Public Const Diameter1 As String = "1 ssz. kapcsolat átmérője"
        Public Const Diameter2 As String = "2 ssz. kapcsolat átmérője"
        Public Const Diameter3 As String = "3 ssz. kapcsolat átmérője"

        Public Const Length0 As String = "0 ssz. kapcsolat hossza"
        Public Const Length1 As String = "1 ssz. kapcsolat hossza"
        Public Const Length2 As String = "2 ssz. kapcsolat hossza"
        Public Const Length3 As String = "3 ssz. kapcsolat hossza"

        Public Const Connectivity As String = "Az elem csatlakozása"
        Public Const Connectivity0 As String = "0 ssz. kapcsolat csatlakozása"
        Public Const Connectivity1 As String = "1 ssz. kapcsolat csatlakozása"
        Public Const Connectivity2 As String = "2 ssz. kapcsolat csatlakozása"
        Public Const Connectivity3 As String = "3 ssz. kapcsolat csatlakozása"

        Public Const Width As String = "Elem szélessége"
        Public Const Height As String = "Elem magassága"
        Public Const Height0 As String = "0 ssz. kapcsolat magassága"
        Public Const Height1 As String = "1 ssz. kapcsolat magassága"

        Public Const Length As String = "Elem hossza"
        Public Const ConnectType As String = "Kapcsolódás típusa"
        Public Const Valve1 As String = "Első szelep"
        Public Const Valve2 As String = "Második szelep"
        ''' <summary>
        ''' PressureDrop1 and PressureDrop2 word the value differently from the Name labels with the
        ''' same member names, so the two classes need to be edited together to stay consistent.
        ''' </summary>
        Public Const PressureDrop1 As String = "Radiátorig elhasznált nyomás 1"
        Public Const PressureDrop2 As String = "Radiátorig elhasznált nyomás 2"

        Public Const U As String = "Elem hőátbocsátási tényezője"
        Public Const ValvePosition As String = "Szelep pozíció"
        Public Const WallLength As String = "Fal hossza"
        Public Const WallHeight As String = "Fal magassága"

        Public Const Material As String = "Idom anyaga"
        Public Const ElbowAngle As String = "Idom szöge"
        Public Const TeeAngle As String = "T-idom szöge (végpont 1 ssz.)"
        Public Const XYAngle1 As String = "Idom első szöge (végpont 1 ssz.)"
        Public Const XYAngle2 As String = "Idom második szöge (végpont 2 ssz.)"
        Public Const XYAngle3 As String = "Keresztidom harmadik szöge (végpont 3 ssz.)"
        Public Const CanInsertToPipe As String = "Megmutatja hogy a fitting illeszthető ehhez a csőhöz"
        Public Const InsertToPipeConnection As String = "Megmutatja melyik a 0 ssz. végpont ellentétes végpontja"
        Public Const InsertToPipeSymmetric As String = "Ez az idom szimmetrikus?"
        Public Const Comment1 As String = "Megjegyzés 1"
        Public Const Comment2 As String = "Megjegyzés 2"
        Public Const Comment3 As String = "Megjegyzés 3"
        Public Const Comment4 As String = "Megjegyzés 4"

        Public Const Velocity As String = "Sebesség a csőben"
        Public Const PipeLength As String = "Cső hossza"
        Public Const Equivalence As String = "Végpont csapoló egyenértéke"
        Public Const NFactor As String = "Berendezés csapoló egyenértéke"
        Public Const KFactor As String = "Idom Zeta értéke"
        Public Const v_flow As String = "Áramlási sebesség a csőben"
        Public Const p_s As String = "Vízcső nyomásvesztesége"
        Public Const p_sum As String = "Vízcső nyomásesése"
        Public Const hperd As String = "Szennyvíz cső h/d"
        Public Const gradient As String = "Szennyvízcső lejtése"
        Public Const LaminatedStructureName As String = "Réteges szerkezet neve"
        Public Const LaminatedStructureU As String = "Réteges szerkezet U-ja"
        Public Const EmergencyOverflowSystem As String = "Vésztúlfolyó rendszer"
        Public Const Volume As String = "Elem térfogat"

        Public Const Distance1 As String = "Távolság 1"
        Public Const Distance2 As String = "Távolság 2"

        Public Const StrangN As String = "Strang sorszám"
    End Class
#End Region

    ''' <summary>
    ''' The two message constants are display text only; whether an item is selected or editable is
    ''' decided by the code that shows them.
    ''' </summary>
    Public Class PropertyPanelLocal
        Public Const PaletteName As String = "PlanPipe tulajdonságok"
        Public Const Edit As String = "PlanPipe szerkesztés"

        Public Const NoItemSelectedForEdit As String = "Nincs elem kiválasztva a szerkesztéshez!"
        Public Const NonEditableItem As String = "Az elem nem szerkeszthető!"

    End Class
    ''' <summary>
    ''' SelectedObject1 is fixed text for a single object. SelectedObjectsMore takes the count as
    ''' argument 0, so String.Format(SelectedObjectsMore, 3) gives "3 objektum kiválasztva".
    ''' Formatting it with no argument throws FormatException.
    ''' </summary>
    Public Class UserControlLocal
        Public Const SelectedObject1 As String = "1 objektum kiválasztva"
        Public Const SelectedObjectsMore As String = "{0} objektum kiválasztva"
    End Class

    Public Class Others

        ''' <summary>
        ''' Used is lowercase, unlike most labels in this file.
        ''' </summary>
        Public Const Used As String = "használatban"

    End Class
End Class
