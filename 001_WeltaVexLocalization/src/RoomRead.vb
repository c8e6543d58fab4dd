''' <summary>
''' Holds, as string constants placed directly on RoomRead, the captions, grid column headers,
''' prompts and status messages of a room import window that reads XML or Excel files.
''' </summary>
Public Class RoomRead
    Public Const DrawingAborted As String = "Drawing Aborted"

    Public Const FormTitle As String = "Reading rooms"
    Public Const ButtonReadText As String = "XML file read"
    Public Const ButtonReadTextIR As String = "Excel file read"
    Public Const NameColumnText As String = "Name"
    ''' <summary>
    ''' The column headers carry their units in parentheses; the superscript two is a non-ASCII
    ''' character.
    ''' </summary>
    Public Const AreaColumnText As String = "Area (m²)"
    Public Const HeightColumnText As String = "Height (m)"
    Public Const DrawColumnButtonText As String = "Draw"
    Public Const RefreshColumnButtonText As String = "Refresh"
    Public Const FunctionText As String = "Function"
    Public Const CoolingTempText As String = "Summer inner temp (°C)"
    Public Const OuterTempText As String = "Winter outer temp (°C)"
    Public Const InnerTempText As String = "Winter inner temp (°C)"
    ''' <summary>
    ''' States the rule that room IDs within one XML file must be unique.
    ''' </summary>
    Public Const ReadError As String = "Wrong XML! Rooms with same ID"
    Public Const AreaQ As String = "Room contour drawing?"
    Public Const AreaD As String = "Draw room contour"
    Public Const RoomNumberInput As String = "Please, add room number!"
    Public Const RoomModSucc As String = "Done"
    Public Const RoomModFail As String = "Modify not successfull"
    Public Const RoomDataCorrectTitle As String = "Add data"
    Public Const RoomDataCorrectPlanPipeRoomType As String = "Planpipe type:"
    ''' <summary>
    ''' Ends with an open parenthesis, and the sentence continues in
    ''' RoomDataCorrectPlanPipeRoomTypeDesc2, so rewording one usually means rewording the other.
    ''' </summary>
    Public Const RoomDataCorrectPlanPipeRoomTypeDesc As String = "Please select the most appropriate ("
    Public Const RoomDataCorrectPlanPipeRoomTypeDesc2 As String = "Planpipe roomtype!"
    Public Const RoomDataCorrectPlanPipeRoomTypeNoData As String = "no data!"
    Public Const RoomDataCorrectTemperatureBottom As String = "Temp below:"

End Class
