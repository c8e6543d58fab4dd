' Groups the Hungarian texts of the drawing tools into nested classes: MessageLocal for notices,
' ErrorLocal for error messages, and FormLocal for form captions, labels, buttons, combo items,
' validation texts and command-line prompts. The outer class has no members of its own, and the
' nesting only scopes names, so a caller writes DrawingLocal.FormLocal.Yes. Every value is a Const
' string that is copied into calling projects at compile time, so a changed text needs those
' projects rebuilt. Option Compare Text makes string comparisons in this file ignore case, but the
' file holds only declarations.
Option Compare Text

Public Class DrawingLocal
    ''' <summary>
    ''' Notices for placing pipes and fittings. The two U entries ask for a layered structure or a U
    ''' value. PlanPipeStart is the only one phrased as a question, asking whether to use a pipe
    ''' that was found.
    ''' </summary>
    Public Class MessageLocal
        Public Const LaminatedUMustValue As String = "Kérem, adjon meg réteges szerkezetet!"
        Public Const FixUMustValue As String = "Kérem, adja meg az U értékét!"
        Public Const CannotPlaceFittingOnConnection As String = "Az idom nem helyezhető a kapcsolatra!"
        Public Const CannotInsertFittingIntoPipe As String = "Az idom nem helyezhető a csőre!"
        Public Const CannotStartPipeOnConnection As String = "A cső nem indulhat a kapcsolatból!"
        Public Const PlanPipeStart As String = "Csövet találtam! Szeretné használni?"
    End Class
    ''' <summary>
    ''' Error texts about the active document, closed wall polylines, connection points and
    ''' selection. None has a format slot, so each is shown as it stands.
    ''' </summary>
    Public Class ErrorLocal
        Public Const DocumentNotAssigned As String = "Nincs aktív dokumentum!"
        Public Const DocumentNotDrawing As String = "A dokumentum nem írható!"
        Public Const PolyWallNotClosed As String = "A szerkesztett vonallánc (fal) nem záródik!"
        Public Const ConnPointMustOnPolygon As String = "A csatlakozási pontnak a vonalláncon kell lennie!"
        Public Const ErrNoSelectedObject As String = "Nincs objektum kiválasztva a művelethez!"
        Public Const DocumentNotSaved As String = "A dokumentum nincs lementve! A folytatáshoz mentse a dokumentumot."
    End Class
    ''' <summary>
    ''' Form-facing texts, grouped by the comment headers below. Some entries share a text
    ''' (TypeIdLabel and TypeLabel, GroundCheckBox and RoofCheckBox, RoomForm and RoomTabPage,
    ''' OpeningsForm and OpeningsGroupBox). They are still separate constants, so translating one
    ''' leaves its twin unchanged.
    ''' </summary>
    Public Class FormLocal

        Public Const Yes As String = "Igen"
        Public Const No As String = "Nem"
        ''' <summary>
        ''' Begins with a period and a space, so it reads as a suffix after a number: 2 joined with
        ''' it gives "2. kapcsolat".
        ''' </summary>
        Public Const ConnectionNumber As String = ". kapcsolat"
        Public Const Up As String = "Felfele"
        Public Const Down As String = "Lefele"
        Public Const Left As String = "Balra"
        Public Const Right As String = "Jobbra"
        ''' <summary>
        ''' Lower-case words for true and false, kept apart from the capitalized Yes and No above.
        ''' </summary>
        Public Const TrueValue As String = "igaz"
        Public Const FalseValue As String = "hamis"

        ''' <summary>
        ''' Warns that a changed layer structure definition is not yet saved and its changes will be
        ''' lost. The four texts after it are notices about incomplete or missing input.
        ''' </summary>
        Public Const LaminatedFormConfirm As String = "A struktúra definíció megváltozott, de még nincs elmentve. A változások el fognak veszni!"
        Public Const OpeningIncomplete As String = "A nyílás definíció nincs kész!"
        Public Const WallIncomplete As String = "Fal definíció nincs kész!"
        Public Const WallNeed As String = "Legalább egy falat meg kell adnia!"
        Public Const TypeNeed As String = "Típust meg kell adnia!"

        ''' <summary>
        ''' Window titles, one per form, each constant named with a Form ending.
        ''' </summary>
        Public Const WallForm As String = "Fal"
        Public Const FloorHeatingForm As String = "Padlófűtés"
        Public Const EQForm As String = "Berendezés"
        Public Const LaminatedForm As String = "Réteges szerkezetek"
        Public Const RadiatorForm As String = "Radiátor"
        Public Const RadiatorValveForm As String = "Radiátor szelep"
        Public Const PipeForm As String = "Cső"
        Public Const FittingForm As String = "Idom"
        Public Const PumpForm As String = "Szivattyú"
        Public Const RoomForm As String = "Helyiség"
        Public Const DrawWallForm As String = "Fal rajzolás"
        Public Const ValveForm As String = "Szelep"
        Public Const FHManifoldForm As String = "Padlófűtés osztógyűjtő"

        Public Const Circle As String = "Kör"
        Public Const Resistance As String = "Ellenállás"


        'Általános
        Public Const FamilyLabel As String = "Család:"
        ''' <summary>
        ''' Labels shared by several forms. Most store their colon in the text itself, but KindLabel
        ''' and DirectionLabel have none. TypeIdLabel has the same text as TypeLabel under RoomForm.
        ''' </summary>
        Public Const KindLabel As String = "Idomtípus"
        Public Const DirectionLabel As String = "Irány"
        Public Const PressureLabel As String = "Nyomás:"
        Public Const DiameterLabel As String = "Átmérő:"
        Public Const TypeIdLabel As String = "Típus:"
        Public Const FixingModeLabel As String = "Rögzítési mód:"
        Public Const SystemLabel As String = "Rendszer:"
        Public Const ElevationLabel As String = "Beillesztési magasság:"

        'FittingForm
        Public Const ElbowLabel As String = "Könyök:"
        ''' <summary>
        ''' Check box captions follow the two fitting labels. FittingElbow and FittingTee further
        ''' down repeat these two texts without the colon.
        ''' </summary>
        Public Const TeeLabel As String = "T-Idom:"
        Public Const FlexCheckBox As String = "Hajlékony"
        Public Const FixedCheckBox As String = "Rögzített"
        Public Const DoubleCheckBox As String = "Dupla"

        'PipeForm
        Public Const XAngleLabel As String = "XSzög"
        ''' <summary>
        ''' These pipe form labels carry no colon and no unit, unlike many other labels in this
        ''' class.
        ''' </summary>
        Public Const YAngleLabel As String = "YSzög"
        Public Const GradientLabel As String = "Lejtés"
        Public Const HeightLabel As String = "Magasság"
        Public Const LengthLabel As String = "Hosszúság"

        'EQForm
        Public Const ManufacturerLabel As String = "Gyártó"
        Public Const GroupLabel As String = "Csoport"
        Public Const NameLabel As String = "Név:"
        Public Const DualDrawingCheckBox As String = "Kettős rajzolás"
        Public Const OffsetLabel As String = "Eltolás:"
        ''' <summary>
        ''' Each temperature label is followed by its check box. GroundCheckBox and RoofCheckBox
        ''' hold the same text but are separate constants.
        ''' </summary>
        Public Const GroundTLabel As String = "Hőmérséklet alatta:"
        Public Const GroundCheckBox As String = "Fűtetlen"
        Public Const RoofTLabel As String = "Hőmérséklet felette:"
        Public Const RoofCheckBox As String = "Fűtetlen"
        Public Const BesideTLabel As String = "Hőmérséklet mellette:"
        Public Const BesideCheckBox As String = "Fűtött mellette"
        ''' <summary>
        ''' Refusal texts for rotating, moving and mirroring. Each states that the whole operation
        ''' is refused because one or more of the objects cannot take it.
        ''' </summary>
        Public Const CanNotRotate As String = "Nem lehet forgatni az objektumokat, mert egy vagy több közülük nem forgatható ebben a nézetben!!"
        Public Const CanNotMove As String = "Nem lehet mozgatni az objektumokat, mert egy vagy több közülük nem mozgatható az adott pontra!"
        Public Const CanNotMirror As String = "Nem lehet tükrözni az objektumokat, mert egy vagy több közülük nem tükrözhető ebben a nézetben!!"


        'RoomForm
        Public Const NumberLabel As String = "Sorszám:"
        Public Const TypeLabel As String = "Típus:"
        Public Const TemperatureLabel As String = "Hőmérséklet:"
        Public Const OuterTemperatureLabel As String = "Külső hőmérséklet:"
        Public Const TimeFactorLabel As String = "Idő tényező:"
        Public Const OtherPowerLabel As String = "Egyéb teljesítmény:"
        Public Const SunHeatingPowerCheckBox As String = "Benapozás"
        Public Const FloorLabel As String = "Padló:"
        Public Const RoofLabel As String = "Tető:"
        Public Const FiltrationLabel As String = "Légcsere:"
        Public Const AreaLabel As String = "Terület:"
        Public Const WaterQtyLabel As String = "Vízmennyiség:"
        Public Const WaterQtyPlusLabel As String = "Plusz vízmennyiség"
        Public Const FictiveCheckBox As String = "Fiktív"
        Public Const HeatingPowerLabel As String = "Fűtési teljesítmény:"
        Public Const RoomHeatingLabel As String = "Hőszükséglet:"
        Public Const FlooringTypeLabel As String = "Padlóburkolat típus:"
        Public Const ThermalFactorLabel As String = "Hővezetési tényező:"
        Public Const HeatingPowerPerAreaLabel As String = "Fűtési teljesítmény/terület:"
        Public Const RadiatorPowerLabel As String = "Radiátor teljesítmény"
        Public Const ZoneTypeLabel As String = "Zóna típusa:"
        Public Const AverageTempLabel As String = "Átlagos felületi hőmérséklet:"
        Public Const HeatLoadLabel As String = "Hőterhelés"
        Public Const OpeningsForm As String = "Nyílászárók"
        Public Const OpeningName As String = "Megnevezés"
        Public Const OpeningWidth As String = "Szélesség [mm]"
        Public Const OpeningHeight As String = "Magasság [mm]"
        Public Const OpeningType As String = "Típus"
        Public Const OpeningAdd As String = "Új"
        Public Const OpeningCancel As String = "Mégse"
        Public Const OpeningRemove As String = "Töröl"
        Public Const OpeningAffu As String = "Megengedett U:"

        ''' <summary>
        ''' Tab captions; RoomTabPage repeats the text of RoomForm.
        ''' </summary>
        Public Const RoomTabPage As String = "Helyiség"
        Public Const WallsTabPage As String = "Falak"

        'RadiatorValveForm
        Public Const FirstFamily As String = "Első kapcsolat családja"
        Public Const SecondFamily As String = "Második kapcsolat családja"
        Public Const ConHeight As String = "Csatlakozás magassága"
        Public Const FirstDiameter As String = "Első kapcsolat átmérője"
        Public Const SecondDiameter As String = "Második kapcsolat átmérője"
        Public Const EmergencyOverflow As String = "Vésztúlfolyó rendszer"

        'Falform
        Public Const LaminatedLabel As String = "Réteges szerkezet"
        Public Const SitingLabel As String = "Tájolás"
        Public Const ArcCheckBox As String = "Ív"
        Public Const UseWholeCheckBox As String = "Teljes helyiség használata"
        Public Const WidthLabel As String = "Szélesség"
        Public Const InnerLabel As String = "Belső"
        ''' <summary>
        ''' BesideLabel and OpeningsLabel carry their units, degrees Celsius and square metres, in
        ''' brackets inside the text.
        ''' </summary>
        Public Const BesideLabel As String = "Mellette [°C]"
        Public Const OpeningsLabel As String = "Nyílászáró [m²]"
        Public Const DisableHatch As String = "Sraffozás kikapcsolása"
        Public Const FloorHeightLabel As String = "Padlómagasság"
        Public Const InclinationLabel As String = "Dőlésszög"

        'FloorHeating
        Public Const MainTabPage As String = "Fő"
        Public Const ConnectionsTabPage As String = "Kapcsolatok"
        Public Const OpeningsGroupBox As String = "Nyílászárók"

        'Commands

        Public Const EmptyComboItem As String = "<üres>"
        Public Const AllComboItem As String = "<mind>"

        Public Const AddButton As String = "Hozzáadás"
        Public Const RemoveButton As String = "Eltávolítás"
        Public Const DrawButton As String = "Rajzolás"
        Public Const EndButton As String = "Befejez"
        Public Const BackButton As String = "Vissza"

        'Errors
        Public Const OffsetInvalid As String = "Az eltolást meg kell adni!"
        ''' <summary>
        ''' The 0 to 360 degree range exists only as words in this text; nothing here enforces it.
        ''' </summary>
        Public Const AngleNumInvalid As String = "A szög 0 és 360 fok közé kell essen!"
        Public Const EmptyManufacturer As String = "Kérem, adja meg a gyártót!"
        Public Const EmptyGroup As String = "Kérem, adja meg a csoportot!"
        Public Const EmptyName As String = "Kérem, adja meg a nevet!"
        Public Const EmptyFamily As String = "Kérem, adja meg a családot!"
        Public Const EmptyTypeId As String = "Kérem, adja meg a a Típus értékét!"
        Public Const EmptySystem As String = "Kérem, adja meg a rendszert!"
        Public Const EmptyPressure As String = "Kérem, adja meg a nyomást!"
        Public Const EmptyDiameter As String = "Kérem, adja meg az átmérőt!"
        Public Const EmptyValue As String = "Kérem, adja meg az értéket!"
        Public Const EmptyValve As String = "Kérem adja meg a szelepet!"
        Public Const ValueMustBeInteger As String = "Az értéknek egész számnak kell lennie"
        Public Const ValueMustBeDouble As String = "Az értéknek számnak kell lennie"
        Public Const ValueMustBePositiveInteger As String = "Az értéknek pozitív egész számnak kell lennie"
        Public Const ValueMustBePositiveDouble As String = "Az értéknek pozitív számnak kell lennie"
        Public Const ValueMustBePositiveIntegerOrZero As String = "Az értéknek pozitív egésznek vagy nullának kell lennie"
        Public Const ValueMustBePositiveDoubleOrZero As String = "Az értéknek pozitív számnak vagy nullának kell lennie"

        ''' <summary>
        ''' States that the return water temperature must be below the supply temperature.
        ''' </summary>
        Public Const ReturnMustBeLower As String = "A visszatérő hőmérsékletnek alacsonyabbnak kell lenni mint az előremenőnek!"

        'Elevation list
        Public Const EQPublicConnection As String = "Közműcsatlakozások"
        Public Const EQOthers As String = "Egyéb berendezések"
        'Fittings
        Public Const FittingCoupling As String = "Toldó"
        Public Const FittingCleanerCoupling As String = "Tisztítóidom"
        Public Const ShortCoupling As String = "Rövid tok"
        Public Const LongCoupling As String = "Hosszútok"
        Public Const FittingCross As String = "Keresztidom"
        Public Const FittingElbow As String = "Könyök"
        Public Const FittingPlug As String = "Végelzáró"
        Public Const FittingTee As String = "T-Idom"
        Public Const FittingValve As String = "Szelep"
        Public Const FittingWallpiece As String = "Falikorong"
        Public Const FittingY As String = "Y"
        Public Const SignFixHold As String = "Fix csőmegfogás"

        ''' <summary>
        ''' Command-line prompts end in a colon and a space, so typed input follows on the same
        ''' line.
        ''' </summary>
        Public Const EnterPosition As String = "Pozíció: "
        Public Const EnterStartPosition As String = "Kezdőpozíció: "
        Public Const EnterEndPosition As String = "Végpozíció: "
        Public Const EnterAngle As String = "Szög: "
        Public Const EnterStampPosition As String = "Pecsét pozíció megadása: "
        Public Const EnterConnectionPosition As String = "Csatlakozási pont megadása: "

        ''' <summary>
        ''' Prompts for the base point, rotation centre, rotation angle and insertion point. After
        ''' them come the two mirror line points and the question whether to erase the source
        ''' objects.
        ''' </summary>
        Public Const EnterMoveBasePoint As String = "Mozgatás alappontjának megadása: "
        Public Const EnterRotationBasePoint As String = "Forgatás középpontjának megadása: "
        Public Const EnterRotationAngle As String = "Forgatás szögének megadása: "
        Public Const EnterMoveTo As String = "Beillesztési pont megadása: "
        Public Const SpecifyMirrorFirstPoint As String = "Specify first point of mirror line: "
        Public Const SpecifyMirrorSecondPoint As String = "Specify second point of mirror line: "
        Public Const EraseSource As String = "Erase source objects?"

        'Connection form
        Public Const ULabel As String = "U:"
        Public Const FontSizeLabel As String = "Betű mérete:"
        Public Const ConnectTypeLabel As String = "Kapcs. típusa:"
        Public Const SelectLabel As String = "Választ"
        Public Const Valve1Label As String = "Előremenő szelep:"
        Public Const Valve2Label As String = "Visszatérő szelep:"
        Public Const SelectInsertionPoint As String = "Kérem adja meg a beillesztési pontot:"
        Public Const SupplyTempLabel As String = "Előremenő víz hőmérséklete:"
        Public Const ReturnTempLabel As String = "Visszatérő víz hőmérséklete:"
        Public Const PlacingModeLabel As String = "Fektetési mód:"
        Public Const PipeDistanceLabel As String = "Csőosztás:"
        Public Const PipeLengthLabel As String = "Cső hossz:"
        ''' <summary>
        ''' These two carry millimetres in brackets, so the unit is part of the stored caption.
        ''' </summary>
        Public Const SimbolSizeTxt As String = "Szimbólum mérete [mm]"
        Public Const GroundPlanTxt As String = "Törési távolság [mm]"
    End Class
End Class
