Public Class PlanGenerator
    Public Class HInput
        Public Const title As String = "Magasságok megadása"
        Public Const l1 As String = "Födém vastagsága:"
        Public Const l2 As String = "Belmagasság:"
    End Class
    Public Class Section
        Public Const spname As String = "Függőleges csőterv"
        Public Const layername As String = "fuggcsoterv"
        Public Const templatename As String = "Template2"
        Public Const cold As String = "H"
        Public Const hot As String = "M"
        Public Const circ As String = "Ci"
        Public Const soil As String = "Sz"
        Public Const hs As String = "Fe"
        Public Const hr As String = "Fv"
    End Class
    Public Class Ground
        Public Const dwgpath As String = "\Template\Template2.dwg"
        Public Const bdquery As String = "Kérem, adja meg a törési távolságot!"
        Public Const groundplanname As String = "Alaprajz - "
        Public Const isometricplanname As String = "Izometria - "
        Public Const groundplannameh As String = "Fűtési alaprajz - "
        Public Const groundplanfail As String = "Hiba történt a feldolgozás során"
        Public Const groundPostFix As String = " - vetített alaprajz"
    End Class

    Public Class DocReplacer
        Public Const LevelNotFound As String = "A rajzhoz nem található szint!"
        Public Const PipeInStrang As String = "A kiválasztott cső strang része, így nem használható!"
        Public Const wrongouterc As String = "Hibás külső kapcsolat!"
    End Class

    Public Class Commands
        Public Const SelectPipe As String = "Kérem válasszon egy csövet!"
        Public Const ObjectIsNotValid As String = "Nem megfelelő objektum!"
    End Class

    ''' <summary>
    ''' PlanPipe Ortho izometria generátor konstansok
    ''' </summary>
    Public Class IsometricPlanFrm
        Public Const UnitLabel As String = "Rajzi egység [1/1000 mm]"
        Public Const BlockMultLabel As String = "Szimbólum szorzó"
        Public Const VerticalGroupBox As String = "Függőleges"
        Public Const VertGT3Label As String = "> 3 m"
        Public Const VertLTE3Label As String = "<= 3 m"
        Public Const HorizontalGroupBox As String = "Vízszintes"
        Public Const HorizGT3Label As String = "> 3 m"
        Public Const HorizGT15LTE3Label As String = "1,5 m < és <= 3 m"
        Public Const HorizGT07LTE15Label As String = "0,7 m < és <= 1,5 m"
        Public Const HorizLTE07Label As String = "<= 0,7 m"
        Public Const BlockGroupBox As String = "Megjelenítendő blokkok"
        Public Const TightenCheckBox As String = "Szűkítő"
        Public Const FixPointCheckBox As String = "Fix megfogás"
        Public Const VertHoriCheckBox As String = "Függőleges-vízszintes iránytörés"
        Public Const HoriHoriCheckBox As String = "Vízszintes-vízszintes iránytörés"
        Public Const OKBtn As String = "OK"
        Public Const CancelBtn As String = "Mégsem"
        Public Const DefaultBtn As String = "Alapértelmezés"

        Public Const FormText As String = "Izometria"

        Public Const ErrDocNotInProject As String = "Az aktuális dokumentum nem része a projectnek!"
    End Class

    ''' <summary>
    ''' PlanGenerator IsometricPlan.vb constansok
    ''' </summary>
    Public Class IsometricPlan
        Public Const LayerName As String = "_ISOMETRIC"
    End Class
End Class
