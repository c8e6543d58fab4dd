''' <summary>
''' Holds the texts of the main form, its save dialog, the listing phrases and unit suffixes,
''' grouped in four nested classes beside the Lang constant. Members are read by full qualification,
''' for example Main.MainLocal.OKButton. Some phrases carry units or colons in their text and are
''' shown as written. MainMeasureLocal instead supplies bare unit strings to join after a number.
''' </summary>
Public Class Main
  '///Language
  Public Const Lang As String = "ENU"
  '///
  ' *********************************************************************************************************************
  ' *   LOCALIZATION: Mainform and SaveFileDialogbox                                                                    *
  ' *********************************************************************************************************************
  Public Class MainLocal
    '///Button Label
    Public Const OKButton As String = "OK"
    Public Const CancelButton As String = "Cancel"
    Public Const OKToAll As String = "OK to all"
    Public Const CloseButton As String = "Close"
    Public Const SaveButtonLabel As String = "Save To File"
    '///Main ComboBox Items, not localized items: name of the family or kind
    Public Const Attribute As String = "Attribute"
    Public Const Value As String = "Value"
    Public Const List As String = "List"
  End Class
  Public Class SaveFileDialogLocal
    Public Const SelFilNam As String = "Select file name"
    ''' <summary>
    ''' Uses the file dialog filter syntax, with description and pattern separated by a vertical
    ''' bar. Further types are added as more description|pattern pairs joined by another bar.
    ''' </summary>
    Public Const Filter_CSV As String = "CSV (Comma separated) (*.csv)|*.csv"
    Public Const FileNotCreate As String = "Cannot create file"
  End Class


  ' *********************************************************************************************************************
  ' *   LOCALIZATION: MainPhrases                                                                                       *
  ' *********************************************************************************************************************
  Public Class MainPhrasesLocal
    '///Second list ($Name) items by family name
    ' MF_M_Rooms
    Public Const Rooms As String = "Rooms"
    Public Const Type As String = "Type"
    Public Const Number As String = "Number"
    Public Const Name As String = "Name"
    Public Const Size As String = "Size"
    ' MF_M_Eq_Equipment
    Public Const Quantity As String = "Quantity"
    Public Const Func As String = "Function"
    ' MF_M_AC_HeatLosses
    Public Const Area As String = "Area (m²)"
    Public Const Volu As String = "Volume (m³)"
    Public Const Temperature As String = "Temperature (°C)"
    '///Third list (ModifyName) items, fixed by designed list pattern
    Public Const Length As String = "Length"
    Public Const Diameter As String = "Diameter"
    Public Const Piece As String = "Piece"
    ''' <summary>
    ''' This is the abbreviated form of Piece for use after a count, as in "4 pcs".
    ''' </summary>
    Public Const Piece_small_short As String = "pcs"
    Public Const Fasteningtacks As String = "Fastening tacks"
    ' MF_M_Pipe_Heating
    Public Const PipeLength As String = "Pipe length"

    '///MF_M_zona_pipes_
    Public Const HST As String = "Heating supply temp. [°C]"
    ''' <summary>
    ''' The temperature captions include [°C] in the text. LCL, LCP and the other results ending in
    ''' a colon expect a value to follow.
    ''' </summary>
    Public Const HRT As String = "Heating return temp. [°C]"
    Public Const FST As String = "Floorheating supply temp. [°C]"
    Public Const FRT As String = "Floorheating return temp. [°C]"
    Public Const LCL As String = "Largest circle length:"
    Public Const LCP As String = "Largest circle pressure:"
    Public Const FCL As String = "Length of heating pipes"
    Public Const FCD As String = "Pipe diameter"
    Public Const FH As String = "Floorheating area"
    Public Const HOF As String = "Height of floors"
    Public Const Heatloss As String = "Heatloss"
    Public Const AverageInnerTemp As String = "Average inner temperature:"
    Public Const HeatingYearly As String = "Yearly net heat-energy demand (QF):"
    Public Const HeatingParams As String = "Thermodynamical characteristics"
    Public Const HeatingPerArea As String = "Specific heat demand:"
    Public Const TotalHeatingPower As String = "Total heat demand:"
    Public Const HeatDemand As String = "Heat demand"
    Public Const ParamNoModify As String = "Can't modify parameter!"
    Public Const ElementNoModify As String = "Can't modify element!"
    Public Const ModifyDiameter As String = "Modify diameter"

    Public Const BaseArea As String = "Floor-space:"
    Public Const VoluValu As String = "Inner capacity:"
  End Class

  ''' <summary>
  ''' Unit strings have no leading space, so a caller adds its own separator: "25" &amp; " " &amp;
  ''' mm gives "25 mm". The perh value starts with a slash to extend another unit, so m3 &amp; perh
  ''' gives "m³/hour".
  ''' </summary>
  Public Class MainMeasureLocal
    Public Const mm As String = "mm"
    Public Const deg As String = "°"
    Public Const thermalres As String = "W/m²K"
    Public Const thermalfact As String = "W/mK"
    Public Const perh As String = "/hour"
    Public Const m3 As String = "m³"
    Public Const m2 As String = "m²"
    Public Const person As String = "person"
  End Class
End Class
