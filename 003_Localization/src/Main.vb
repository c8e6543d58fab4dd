' Holds Hungarian texts shared across the program, plus the language code Lang. Nested classes
' cover common buttons, the save-file dialog, general phrases and units of measure. Callers read
' each value by qualified name, such as Main.MainLocal.OKButton.
Option Compare Text

Public Class Main
    ''' <summary>
    ''' Lang sits directly on Main, outside the nested classes, so it is read as Main.Lang.
    ''' </summary>
    Public Const Lang As String = "HUN"

    Public Class MainLocal
        ''' <summary>
        ''' These constants have no As clause, so each takes its String type from its literal, as in
        ''' the phrase and unit classes below.
        ''' </summary>
        Public Const OKButton = "OK"
        Public Const CancelButton = "Mégsem"
        Public Const OKToAll = "Mind"
        Public Const CloseButton = "Bezár"
        Public Const SaveButtonLabel = "Mentés"
        Public Const Attribute As String = "Tulajdonság"
        Public Const Value As String = "Érték"
        Public Const List As String = "Lista"
    End Class

    Public Class SaveFileDialogLocal
        Public Const SelFilNam As String = "File neve"
        ''' <summary>
        ''' Follows the SaveFileDialog.Filter format of description|pattern pairs. It holds one
        ''' pair, so the dialog offers only *.csv files.
        ''' </summary>
        Public Const Filter_CSV As String = "CSV (Pontosvesszővel tagolt) (*.csv)|*.csv"
        Public Const FileNotCreate As String = "A file nem hozható létre"

    End Class

    Public Class MainPhrasesLocal
        Public Const Rooms = "Helyiségek"
        Public Const Type = "Típus"
        Public Const Number = "Szám"
        Public Const Name = "Megnevezés"
        Public Const Size = "Méret"
        Public Const Quantity = "Mennyiség"
        Public Const Func = "Rendeltetés"
        ''' <summary>
        ''' Area, Volu and Temperature carry their units in brackets inside the text.
        ''' </summary>
        Public Const Area = "Terület (m²)"
        Public Const Volu = "Térfogat (m³)"
        Public Const Temperature = "Hőmérséklet (°C)"
        Public Const Length = "Hossz"
        Public Const Diameter = "Átmérő"
        Public Const Piece = "Darab"
        ''' <summary>
        ''' Abbreviated counterpart of Piece.
        ''' </summary>
        Public Const Piece_small_short = "db"
        Public Const Fasteningtacks = "Rögzítőtüske"
        Public Const PipeLength = "Csőhossz"
        ''' <summary>
        ''' These six temperature captions carry °C in brackets and come in supply and return pairs.
        ''' </summary>
        Public Const HST = "Fűtés előremenő hőm. [°C]"
        Public Const HRT = "Fűtés visszatérő hőm. [°C]"
        Public Const CST = "Hűtés előrementő hőm. [°C]"
        Public Const CRT = "Hűtés visszatérő hőm. [°C]"
        Public Const FST = "Padlófűtés előremenő hőm. [°C]"
        Public Const FRT = "Padlófűtés visszatérő hőm. [°C]"
        Public Const LCL = "Mértékadó kör hossza:"
        Public Const LCP = "Mértékadó kör nyomása:"
        Public Const FCL = "Padlófűtési kör hossza"
        Public Const FCD = "Padlófűtési cső átmérője"
        Public Const FH = "Padlófűtési elem"
        Public Const HOF = "Szintek magassága"
        Public Const Heatloss = "Hőveszteség"
        Public Const AverageInnerTemp = "Átlagos belső hőmérséklet:"
        Public Const HeatingYearly = "Fűtés éves nettó hőenergia igény (QF):"
        Public Const HeatingParams = "Hőtechnikai jellemzők"
        Public Const HeatingPerArea = "Fajlagos hőszükséglet:"
        Public Const TotalHeatingPower = "Összes hőszükséglet:"
        Public Const HeatDemand = "Hőszükséglet"
        ''' <summary>
        ''' Refusal texts for editing a parameter or an element.
        ''' </summary>
        Public Const ParamNoModify = "Ez a paraméter nem módosítható!"
        Public Const ElementNoModify = "Ez az elem nem módosítható!"
        Public Const ModifyDiameter = "Átmérő módosítása"
        Public Const BaseArea = "Alapterület:"
        Public Const VoluValu = "Hasznos belső térfogat:"

    End Class

    Public Class MainMeasureLocal
        Public Const mm = "mm"
        Public Const deg = "°"
        Public Const thermalres = "W/m²K"
        Public Const thermalfact = "W/mK"
        ''' <summary>
        ''' Begins with a slash, so it is appended after another unit: m3 joined with it gives
        ''' "m³/óra".
        ''' </summary>
        Public Const perh = "/óra"
        Public Const m3 = "m³"
        Public Const m2 = "m²"
        Public Const person = "fő"
    End Class
End Class
