' Holds fixed user-interface text for the wall and ceiling heating/cooling feature as compile-time
' string constants, grouped in one nested class that callers reach as
' WallHeatingLocal.WallHeatingLocal2.Member without creating any object. Option Compare Text makes
' any =, <, > or Like comparison between strings in this file ignore case, but the file itself
' compares nothing. Because the values are Const, the compiler copies them into every caller, so
' edited text reaches another assembly only after that assembly is rebuilt.
Option Compare Text

Public Class WallHeatingLocal

    Public Class WallHeatingLocal1
    End Class

    ''' <summary>
    ''' Every member is a Public Const String, which Visual Basic treats as Shared, so each value is
    ''' read through the class name and no instance is involved.
    ''' </summary>
    Public Class WallHeatingLocal2
        Public Const WallHeatingForm As String = "Felület hűtés/fűtés elem"
        ''' <summary>
        ''' Creating and Editing begin with a space so they can be appended straight after
        ''' WallHeatingForm: WallHeatingForm &amp; Editing yields "Felület hűtés/fűtés elem
        ''' szerkesztése", with the separator supplied by the suffix.
        ''' </summary>
        Public Const Creating As String = " létrehozása"
        Public Const Editing As String = " szerkesztése"
        Public Const Selected As String = "Kiválasztva"
        ''' <summary>
        ''' The _l members hold lowercase forms of the capitalized Wet, Dry, Wall and Ceiling
        ''' constants further down; the two sets are separate values, so editing one spelling leaves
        ''' the other unchanged.
        ''' </summary>
        Public Const Wet_l As String = "nedves"
        Public Const Dry_l As String = "száraz"
        Public Const Wall_l As String = "fali"
        Public Const Ceil_l As String = "mennyezeti"
        Public Const Element As String = "felület h/f elem"
        ''' <summary>
        ''' WrongElement ends on a word with no trailing space or punctuation, so any text a caller
        ''' appends after it must bring its own separator.
        ''' </summary>
        Public Const WrongElement As String = "Nem megfelelő elem! Kiválasztandó"
        Public Const WrongElement_Area As String = "Nem megfelelő elem! Túl kicsi a terület!"
        Public Const Registers As String = "Regiszterek"
        Public Const Register As String = "regiszter"
        Public Const ItemSelectedAlready As String = "Ez az elem már ki lett választva!"
        Public Const Circuit As String = "kör"
        Public Const LabelFunction As String = "Funkció"
        Public Const ConnectedPipeDiameter As String = "Csatlakozó cső átmérője"
        Public Const Cladding As String = "Burkolat típusa"
        Public Const Heating As String = "Fűtés"
        Public Const Cooling As String = "Hűtés"
        Public Const Hatching As String = "Sraffozás"
        Public Const Circuits As String = "Körök"
        Public Const CoolingPower As String = "Hűtési teljesítmény"
        Public Const CoolingPowerPerArea As String = "Hűtési teljesítmény / terület"
        Public Const AverageTemp As String = "Átlagos felületi hőmérséklet"
        Public Const AverageHeatingTemp As String = "Átlagos fűtési felületi hőmérséklet"
        Public Const AverageCoolingTemp As String = "Átlagos hűtési felületi hőmérséklet"
        Public Const SurfaceHeatingPower As String = "Felületi fűtési teljesítmény"
        Public Const SurfaceCoolingPower As String = "Felületi hűtési teljesítmény"
        Public Const SurfacePowers As String = "Felület h/f teljesítmények"
        Public Const WallHeatingFieldForm As String = "Felület hűtés/fűtés mező rajzolása"
        ''' <summary>
        ''' A member named System shadows the System namespace inside this class, and Type below
        ''' shadows System.Type in the same way, so code added to this class must write
        ''' Global.System to reach the framework.
        ''' </summary>
        Public Const System As String = "Rendszer"
        Public Const Wet As String = "Nedves"
        Public Const Dry As String = "Száraz"
        Public Const Type As String = "Típus"
        Public Const Wall As String = "Fali"
        Public Const Ceiling As String = "Mennyezeti"
        Public Const Draw As String = "Lehelyez"
        Public Const EndDraw As String = "Befejez"
        Public Const Drawn As String = "Lehelyezve"
        Public Const Paneltype As String = "Panel típusa"
        Public Const CalcArea As String = "Számítási terület"
        Public Const PosB As String = "Alsó pozíció"
        Public Const PosT As String = "Felső pozíció"
        ''' <summary>
        ''' PosTPosB, SelectHC, SetCirc, ReturnMustBeHigher and the Select... entries are message
        ''' texts only; the conditions they describe are checked by the code that shows them, not
        ''' here.
        ''' </summary>
        Public Const PosTPosB As String = "Az alsó pozíciónak kisebbnek kell lennie a felső pozíciónál!"
        Public Const SelectHC As String = "Válasszon legalább egy funkciót!"
        Public Const SetCirc As String = "Adja meg a körök számát!"
        Public Const Refrigerant As String = "Hűtőközeg"
        Public Const Viscosity As String = "Viszkozitás"
        Public Const Density As String = "Sűrűség"
        Public Const RoomCoolingTemp As String = "Hűtési hőmérséklet"
        Public Const ReturnMustBeHigher As String = "A visszatérő hőmérsékletnek magasabbnak kell lenni mint az előremenőnek!"
        Public Const SelectField As String = "Válasszon egy mezőt!"
        Public Const SelectWetGroup As String = "Válasszon egy nedves rendszerű hűtési/fűtési csoportot!"
        Public Const SelectGroup As String = "Válasszon egy hűtési/fűtési csoportot!"
        Public Const DryPanels As String = "Száraz panelek"
        Public Const WetPanels As String = "Falfűtés cső"
        Public Const SurfaceElements As String = "Felület hűtés/fűtés elemek"
        Public Const Fastenings As String = "Rögzítősínek"
        Public Const Wallheatingpipes As String = "Falfűtés bekötő cső"
        Public Const Wallheatinglinkpipes As String = "Falfűtés összekötő csövek"
        Public Const FlooringThermalFactor As String = "Burkolat hővezetési tényező"

    End Class


End Class
