' Holds the Hungarian message texts for database and dataset errors as public string constants.
' Nothing here runs; callers read each value by name, for example DatabaseLocal.TableNotFound.
' Because they are Const, the values are compiled into every calling project, so an edited text
' shows up there only after that project is rebuilt.
Option Compare Text

Public Class DatabaseLocal
    Public Const DBException As String = "Adatbázis hiba történt: "
    Public Const DataSetIsNothing As String = "Az adathalmaz üres vagy nem létezik!"
    Public Const DataSetNotBrowse As String = "Az adathalmaz nem tallózható!"
    Public Const DataSetCanNotModifying As String = "Az adathalmaz nem beszúró vagy módosító állapotban van!"
    Public Const DataSetNoRecordForEdit As String = "Nincs módosítható rekord az adathalmazban!"
    ''' <summary>
    ''' String.Format fills the {0:G} slot. For example, String.Format(TableAlreadyExists, "Rooms")
    ''' puts Rooms inside the parentheses.
    ''' </summary>
    Public Const TableAlreadyExists As String = "A tábla ({0:G}) már létezik az adatbázisban!"
    Public Const IndexAlreadyContainsField As String = "Az index már tartalmazza a mezőt: ({0:G})!"
    Public Const CanNotModifyReadOnlyField As String = "Az adatmező csak olvasható!"
    Public Const CanNotModifyReadOnlyDataset As String = "Az adat csak olvasható!"
    Public Const ValueTypeNotMatchDataType As String = "Az érték típusa ({0:G}) nem egyezik a mező típusával ({1:G})!"
    Public Const DataSetNotOpened As String = "Az adathalmaz nincs megnyitva!"
    Public Const TableNotFound As String = "A tábla ({0:G}) nem létezik az adatbázisban!"
    Public Const FieldTypeAndKeyFieldTypeIsNotEqual As String = "A mező típusa ({0:G}) és a kulcs típusa ({1:G}) nem egyezik!"
    Public Const FieldMustHaveValue As String = "A mezőnek kell értéekt tartalmaznia ({0:G})!"
    Public Const FieldNotFoundInDataSet As String = "A mező ({1:G} nem található az adathalmazban!"
End Class
