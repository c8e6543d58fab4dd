' Collects the Hungarian texts of the water, heating and drainage network checks, labeling,
' material list and resizing steps. Top-level constants cover checks, labels and the material
' list. Nested classes split off write and resize errors, heating parameters, command results and
' the document replacer, so callers write, for example,
' Localization_Watercalculation.HeatingLocal.HC_Title. The NameBySystemProp enum sits beside them
' with fixed numeric values. All texts are Const and compiled into callers, so an edit takes
' effect there only after a rebuild.
Option Compare Text

Public Class Localization_Watercalculation
    ''' <summary>
    ''' Members without an initializer count up from zero, so _hideg is 0 and _szenny is 5. _esoviz
    ''' is set to 8, which leaves 6 and 7 without a name. ToString returns the name with its leading
    ''' underscore, so 4 prints as "_circ", while an unnamed value such as 6 prints as "6".
    ''' </summary>
    Public Enum NameBySystemProp
        _hideg
        _meleg
        _futes
        _fut
        _circ
        _szenny
        _esoviz = 8

    End Enum


    ''' <summary>
    ''' Heading and dialog title for the list of unconnected objects. The heading ends in a colon,
    ''' so the list can follow it.
    ''' </summary>
    Public Const WC_ObjectNotConnectedMain As String = "Objektumok csatlakozás nélkül. Kérem ellenőrizze:"
    Public Const WC_ObjectNotConnectedMainTitle As String = "Ellenőrzés hiba"
    Public Const WC_ObjectNotConnected As String = "Nincs csatlakoztatva egy objektum!"

    ''' <summary>
    ''' Missing start point errors: one for a utility connection, one for a hot water start and one
    ''' for a heating start.
    ''' </summary>
    Public Const WC_NoPC As String = "HIBA! Nincs Közműcsatlakozás!"
    Public Const WC_NoPC_Hot As String = "HIBA! Nincs melegvizes kezdőpont (közműcsatlakozás vagy vízmelegítő)!"
    Public Const WC_NoPC_HS As String = "HIBA! Nincs fűtési kezdőpont (kazán)!"
    Public Const WC_NoCirc As String = "Hiba! Nem találom a cirkulációs rendszer elemeit!"
    ''' <summary>
    ''' Ends with a colon and a space, so the failure detail can be appended.
    ''' </summary>
    Public Const WC_Fail As String = "HIBA történt az ellenőrzés során: "

    Public Const Fork As String = "Elágazás van a hálózatban!"
    Public Const WrongEquipment As String = "Nem megfelelő hálózat, idegen berendezés!"

    Public Const WC_Fail_Loop As String = "HIBA! Hurok!"
    ''' <summary>
    ''' Ends with "Handle: ", so the handle value is appended right after it.
    ''' </summary>
    Public Const WC_Fail_Wrapper As String = "HIBA! Handle nem ad vissza burkolót! Handle: "
    Public Const WC_Fail_Hot_NotAppEqu As String = "HIBA! Nem megfelelő a melegvíz kezdőberendezése!"
    ''' <summary>
    ''' States that the cold water calculation must run first; that order is stated only in text
    ''' here.
    ''' </summary>
    Public Const WC_Fail_Hot_NotAppEquPress As String = "HIBA! Először a hidegvíz számítást kell futtatni!"
    Public Const WC_ObjectUnknown As String = "Ismeretlen objektum!"
    Public Const WC_Fail_HS_FURNACECONNS As String = "Hiba! Nem megfelelő kazán kapcsolatok!"

    Public Const WC_Labeling As String = "Címkézés"
    ''' <summary>
    ''' States that the letter size must be a number greater than 0.
    ''' </summary>
    Public Const WC_LetterSize As String = "Kérem, betűméretnek 0-nál nagyobb számot adjon meg!"
    Public Const WC_Warning As String = "Figyelem!"
    Public Const WC_PipeDiameter As String = "Cső átmérője"
    Public Const WC_PipeType As String = "Cső típusa"
    Public Const WC_VFlow As String = "Áramlási sebesség"
    Public Const WC_P As String = "Nyomásveszteség"
    Public Const WC_PSum As String = "Elhasznált nyomás"
    Public Const WC_IThickness As String = "Csőszigetelés vastagsága"
    Public Const WC_IType As String = "Csőszigetelés típusa"
    Public Const WC_Grad As String = "Lejtés mértéke"
    Public Const WC_hpd As String = "Telítettségi fok"
    Public Const WC_MainParam As String = "Általános paraméterek"
    Public Const WC_HWParam As String = "Melegvíz paraméterek"
    Public Const WC_SParam As String = "Szennyvíz paraméterek"
    Public Const WC_OParam As String = "Egyéb paraméterek"
    Public Const WC_LetterSizeInput As String = "Feliratok betűmérete:"

    ''' <summary>
    ''' Material list texts: the title, the fiber or roll choice and its question, fitting group
    ''' names and column headers.
    ''' </summary>
    Public Const WC_M_Title As String = "Anyaglista"
    Public Const WC_M_Fiber As String = "Szál"
    Public Const WC_M_Roll As String = "Tekercs"
    Public Const WC_M_Qwestion As String = "Csövek kigyűjtési formája"
    Public Const WC_Material_Fittings_Elbow As String = "Könyök"
    Public Const WC_Material_Fittings_Tee As String = "T-idom"
    Public Const WC_Material_Fittings_Wallpiece As String = "Falikorong"
    Public Const WC_Material_Fittings_Coupling As String = "Toldó"
    Public Const WC_Material_Fittings_Cross As String = "Keresztidom"
    Public Const WC_Material_Fittings_Other As String = "Egyéb"
    Public Const WC_Material_Pipes As String = "Csövek"
    Public Const WC_Material_FHPipes As String = "Padlófűtés csövek"
    Public Const WC_Material_FHFittings As String = "Padlófűtés szerelvények"
    Public Const WC_Material_Fittings As String = "Szerelvények"
    Public Const WC_Material_TID As String = "Termékkód"
    Public Const WC_Material_LengthUnit As String = "Egység csőhossz m"
    Public Const WC_Material_LengthReal As String = "Valós csőhossz"
    Public Const WC_Material_FLength As String = "Teljes hossz"
    ''' <summary>
    ''' Starts with an underscore, so it keeps a separator when joined after another string: "x"
    ''' joined with it gives "x_anyaglista".
    ''' </summary>
    Public Const WC_Material_material As String = "_anyaglista"
    ''' <summary>
    ''' {0} is filled by String.Format: String.Format(WC_Material_ListReady, "a.csv") gives "A lista
    ''' (a.csv) elkészült".
    ''' </summary>
    Public Const WC_Material_ListReady As String = "A lista ({0}) elkészült"
    Public Const WC_Material_ColObj As String = "Rajzi objektumok összegyűjtése..."

    Public Const WC_Query_Place As String = "Válassza ki a címke helyét:"
    ''' <summary>
    ''' WC_Query_point, WC_Query_objsel and WC_Query_notobjsel start with a space, so they read as
    ''' suffixes after another value.
    ''' </summary>
    Public Const WC_Query_point As String = " pont kiválasztva."
    Public Const WC_Query_Object As String = "Válasszon egy rajzi elemet:"
    Public Const WC_Query_objsel As String = " rajzi elem kiválasztva."
    Public Const WC_Query_notobjsel As String = " nem megfelelő rajzi elem lett kiválasztva."
    Public Const WC_PipeList As String = "Csövek adatainak listázása..."
    Public Const MissingParams As String = "Hiányzó paraméterek. Kérem, adja meg a Projektmenedzserben:"
    Public Const TempMustBeGTOut As String = "A belső hőmérséklet nagyobb kell legyen, mint a külső!"

    ''' <summary>
    ''' Errors from writing back and from resizing fittings. Inside this class the short name
    ''' WC_Fail refers to the nested constant, while the outer Localization_Watercalculation.WC_Fail
    ''' has a different text.
    ''' </summary>
    Public Class WriteDbLocal
        Public Const WC_FittingResizeFail As String = "Az idomok átméretezése nem megoldható. Kapcsolatok megszüntetve: "
        Public Const WC_InsertFail As String = "Hiba az elem beszúrásánál"
        Public Const WC_Fail As String = "Hiba"
        Public Const WC_ReSizingFail As String = "Átméretezési hiba"
        Public Const WC_ReSizingFailMoreF As String = "Egymáshoz kapcsolódó idomok nem átméretezhetők"
        Public Const WC_ReSizingNotF As String = "Nem található megfelelő idom"
        Public Const WC_ReSizingNotI As String = "Az új idom nem beilleszthető. Lehet, hogy nincs elég hely."
        Public Const WC_ReSizingNotC As String = "Szűkítő beillesztése szükséges, de nem sikerült. Lehet, hogy nincs elég hely, vagy nincs megfelelő szűkítő."
        Public Const WC_RadiNotC As String = "Nem elvégezhető a radiátor beszabályozás."
        ''' <summary>
        ''' {0} is filled by String.Format; with 3 the text starts "3 radiátornál".
        ''' </summary>
        Public Const WC_RadiNotC2 As String = "{0} radiátornál nem elvégezhető a beszabályozás."
        Public Const WC_RadiSmall As String = "Túl kicsi a szelep"
    End Class
#Region "Heating"
    ''' <summary>
    ''' Labels for the heating network parameter dialog. The HC_ entries after the title end in a
    ''' colon and a space, so a value can follow them.
    ''' </summary>
    Public Class HeatingLocal
        Public Const HC_Title As String = "Fűtési hálózat paraméterei"
        Public Const HC_Velocity As String = "Méretezési sebesség: "
        Public Const HC_Forw As String = "Előremenő víz hőmérséklete: "
        Public Const HC_Bacw As String = "Visszatérő víz hőmérséklete: "
        Public Const HC_Pres As String = "Maximális elhasznált nyomás (fűtés): "
        Public Const TooLow As String = "Túl kicsi érték!"
        Public Const WhichFixed As String = "Kötött irány: "
        Public Const FForw As String = "Előremenő"
        Public Const FBacw As String = "Visszatérő"
        Public Const WTemp As String = "Vízhőmérséklet"

    End Class
#End Region

#Region "Commands"
    Public Class CommandsLocal
        Public Const WC_Ready As String = "Egyes rajzokban hibák vannak"
        Public Const WC_ReadyOK As String = "Nem találtam hibát."
        ''' <summary>
        ''' Two slots: String.Format(WC_Info, 5, 3) gives "Talált: 5 hálózat. Ellenőrizve: 3.".
        ''' </summary>
        Public Const WC_Info As String = "Talált: {0} hálózat. Ellenőrizve: {1}."
    End Class
#End Region

#Region "replacer"
    ''' <summary>
    ''' A single message about an outer connection between drawings that does not fit.
    ''' </summary>
    Public Class DocumentReplacer
        Public Const WC_OutFail As String = "Nem jó külső kapcsolat a rajzok között"
    End Class
#End Region

End Class
