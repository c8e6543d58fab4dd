Option Compare Text

''' <summary>
''' The room values the form hands to Objects.Room and DrawingManager, the walls and openings
''' accepted on OK, and the values remembered for the next room.
''' </summary>
Partial Public Class RoomForm

#Region "Saved values"
    ' Last accepted values, shared by every instance, so the next room form starts from them. The
    ' defaults give a first form that passes its own checks.
    Private Shared m_SaveTemperature As Double = 20
    ''' <summary>
    ''' The cooling temperature is held as an Integer while the heating temperature is a Double,
    ''' matching CoolingTemp, which rounds what was typed with CInt; "26.5" becomes 26 and "27.5"
    ''' becomes 28, because CInt rounds halves to the even integer.
    ''' </summary>
    Private Shared m_SaveCoolingTemperature As Integer = 26
    Private Shared m_SaveOuterTemperature As Double = -15
    Private Shared m_SaveHeight As Double = 2700
    Private Shared m_SaveTimeFactor As Integer = 1
    ''' <summary>
    ''' Fields without an initializer start at the type's default, so the first form shows 0 for
    ''' other power and the structure ids, and False for the beside check.
    ''' </summary>
    Private Shared m_SaveOtherPower As Double
    Private Shared m_SaveSunHeatinPower As Boolean = True
    Private Shared m_SaveFloor As Integer
    Private Shared m_SaveFloorU As Double
    Private Shared m_SaveRoof As Integer
    Private Shared m_SaveRoofU As Double
    Private Shared m_SaveFiltration As Integer
    Private Shared m_SaveFiltrationValue As Double
    Private Shared m_SaveFiltrationPerson As Integer = 1
    Private Shared m_SaveRoomType As Integer
    Private Shared m_SaveFontSize As Double = 100
    Private Shared m_SaveFloorHeating As Boolean = True
    Private Shared m_SaveRoofHeating As Boolean = True
    ''' <summary>
    ''' An empty string stands for the outside, as FloorTemperature and RoofTemperature read it, so
    ''' a first form treats the spaces above and below as outside.
    ''' </summary>
    Private Shared m_SaveRoofTemp As String = ""
    Private Shared m_SaveRoomTemp As String = ""
    Private Shared m_SaveBeside As String = ""
    Private Shared m_SaveBesideCheck As Boolean
#End Region

#Region "Room values"
    Public Property RoomName() As String
        Get
            Return NameTextBox.Text
        End Get
        Set(ByVal value As String)
            NameTextBox.Text = value
        End Set
    End Property

    Public Property Number() As String
        Get
            Return NumberTextBox.Text
        End Get
        Set(ByVal value As String)
            NumberTextBox.Text = value
        End Set
    End Property

    Public Property RoomType() As Integer
        Get
            ' The id is read from the combo on every call, so it is not cached and follows the
            ' current selection.
            Return FormSupport.GetComboValueInt(TypeComboBox)
        End Get
        Set(ByVal value As Integer)
            FormSupport.SetComboValue(TypeComboBox, value)
        End Set
    End Property

    Public Property Temperature() As Double
        Get
            ' Each read parses the text box again; an empty box gives 0 through ToNumber, so a
            ' cleared field is not told apart from a typed zero.
            Return ToNumber(TemperatureTextBox.Text)
        End Get
        Set(ByVal value As Double)
            TemperatureTextBox.Text = value.ToString
        End Set
    End Property

    Public Property OuterTemperature() As Double
        Get
            Return ToNumber(OuterTemperatureTextBox.Text)
        End Get
        Set(ByVal value As Double)
            OuterTemperatureTextBox.Text = value.ToString
        End Set
    End Property

    Public Property HeatLoad() As Integer
        Get
            ' CInt rounds half to even, so "2.5" gives 2 and "3.5" gives 4, and text beyond the
            ' Integer range throws OverflowException instead of clamping.
            Return CInt(ToNumber(txtHeatLoad.Text))
        End Get
        Set(ByVal value As Integer)
            txtHeatLoad.Text = value.ToString
        End Set
    End Property

    Public Property CoolingTemp() As Integer
        Get
            Return CInt(ToNumber(TextBox_CoolingTemp.Text))
        End Get
        Set(ByVal value As Integer)
            TextBox_CoolingTemp.Text = value.ToString
        End Set
    End Property

    Public Property RoomHeight() As Double
        Get
            Return ToNumber(HeightTextBox.Text)
        End Get
        Set(ByVal value As Double)
            HeightTextBox.Text = value.ToString
        End Set
    End Property

    Public Property TimeFactor() As Integer
        Get
            ' Rounds the same way as HeatLoad, so "1.5" reads back as 2.
            Return CInt(ToNumber(TimeFactorTextBox.Text))
        End Get
        Set(ByVal value As Integer)
            TimeFactorTextBox.Text = value.ToString
        End Set
    End Property

    Public Property OtherPower() As Double
        Get
            Return ToNumber(OtherPowerTextBox.Text)
        End Get
        Set(ByVal value As Double)
            OtherPowerTextBox.Text = value.ToString
        End Set
    End Property

    Public Property SunHeatingPower() As Boolean
        Get
            Return SunHeatingPowerCheckBox.Checked
        End Get
        Set(ByVal value As Boolean)
            SunHeatingPowerCheckBox.Checked = value
        End Set
    End Property

    ''' <summary>
    ''' The floor structure's id; FloorName and FloorU go with it.
    ''' </summary>
    Public Property Floor() As Integer
        Get
            Return FormSupport.GetComboValueInt(FloorComboBox)
        End Get
        Set(ByVal value As Integer)
            FormSupport.SetComboValue(FloorComboBox, value)
        End Set
    End Property

    ''' <summary>
    ''' A name missing from the structure list (an edited room) is added to it and selected.
    ''' </summary>
    Public Property FloorName() As String
        Get
            Return FloorComboBox.Text
        End Get
        Set(ByVal value As String)
            FormSupport.SetComboValueText(FloorComboBox, value)
        End Set
    End Property

    Public Property FloorU() As Double
        Get
            ' Backed by a field, not a control, so choosing another floor in the combo does not
            ' change it; the caller keeps it in step with Floor and FloorName.
            Return m_FloorU
        End Get
        Set(ByVal value As Double)
            m_FloorU = value
        End Set
    End Property

    ''' <summary>
    ''' The temperature below the floor; empty (the Fűtetlen box ticked) means the outside.
    ''' </summary>
    Public Property FloorTemperature() As String
        Get
            Return TextBox_Ground.Text
        End Get
        Set(ByVal value As String)
            ' The check box follows the value: "" ticks it and any other text unticks it, and the
            ' text is then stored unchanged.
            FloorTemperatureCheckBox.Checked = (value = "")
            TextBox_Ground.Text = value
        End Set
    End Property

    Public Property Roof() As Integer
        Get
            Return FormSupport.GetComboValueInt(RoofComboBox)
        End Get
        Set(ByVal value As Integer)
            FormSupport.SetComboValue(RoofComboBox, value)
        End Set
    End Property

    Public Property RoofName() As String
        Get
            Return RoofComboBox.Text
        End Get
        Set(ByVal value As String)
            FormSupport.SetComboValueText(RoofComboBox, value)
        End Set
    End Property

    Public Property RoofU() As Double
        Get
            Return m_RoofU
        End Get
        Set(ByVal value As Double)
            m_RoofU = value
        End Set
    End Property

    ''' <summary>
    ''' The temperature above the ceiling; empty means the outside.
    ''' </summary>
    Public Property RoofTemperature() As String
        Get
            ' The getter returns the box text as is and does not consult RoofTemperatureCheckBox.
            Return TextBox_Roof.Text
        End Get
        Set(ByVal value As String)
            ' Same rule as FloorTemperature: the box is ticked exactly when the value is empty.
            RoofTemperatureCheckBox.Checked = (value = "")
            TextBox_Roof.Text = value
        End Set
    End Property

    Public Property Filtration() As Integer
        Get
            Return FormSupport.GetComboValueInt(FiltrationComboBox)
        End Get
        Set(ByVal value As Integer)
            FormSupport.SetComboValue(FiltrationComboBox, value)
        End Set
    End Property

    Public Property FiltrationValue() As Double
        Get
            Return ToNumber(FiltrationValueTextBox.Text)
        End Get
        Set(ByVal value As Double)
            FiltrationValueTextBox.Text = value.ToString
        End Set
    End Property

    Public Property FiltrationPerson() As Integer
        Get
            ' Rounds like the other Integer fields, so "1.5" persons read as 2.
            Return CInt(ToNumber(FiltrationPersonTextBox.Text))
        End Get
        Set(ByVal value As Integer)
            FiltrationPersonTextBox.Text = value.ToString
        End Set
    End Property

    ''' <summary>
    ''' Text height of the room stamp.
    ''' </summary>
    Public Property FontSize() As Double
        Get
            Return ToNumber(FontSizeTextBox.Text)
        End Get
        Set(ByVal value As Double)
            FontSizeTextBox.Text = value.ToString
        End Set
    End Property

    ''' <summary>
    ''' Empty text reads as 0.
    ''' </summary>
    Private Shared Function ToNumber(ByVal s As String) As Double
        ' In Visual Basic, Nothing also compares equal to "", so a null string reads as 0 as well.
        If s = "" Then Return 0
        Return FormSupport.ToDouble(s)
    End Function
#End Region

#Region "Walls accepted on OK"
    Public ReadOnly Property WallCount() As Integer
        Get
            ' Counts the walls collected for the room, which includes those loaded by
            ' Initialize(r).
            Return m_WallStrs.Count
        End Get
    End Property

    Default Public ReadOnly Property Item(ByVal idx As Integer) As WallStr
        Get
            ' idx runs from 0 to WallCount - 1.
            Return m_WallStrs(idx)
        End Get
    End Property

    Public ReadOnly Property OpeningCount(ByVal wallIdx As Integer) As Integer
        Get
            ' wallIdx uses the same 0-based numbering as Item, so OpeningCount(i) belongs to
            ' Me(i).
            Return m_OpeningStrs(wallIdx).Count
        End Get
    End Property

    Public ReadOnly Property Opening(ByVal wallIdx As Integer, ByVal idx As Integer) As OpeningStr
        Get
            ' idx runs from 0 to OpeningCount(wallIdx) - 1.
            Return m_OpeningStrs(wallIdx)(idx)
        End Get
    End Property
#End Region

    ''' <summary>
    ''' Prepares the form for editing room r: the lists are filled as for a new room, then r's
    ''' walls and openings are loaded. Their structures are kept by name (Laminated = -1), which
    ''' m_Edit accepts. The caller sets the room values afterwards.
    ''' </summary>
    Public Sub Initialize(ByVal r As Objects.Room)
        ' The parameterless Initialize runs first, and the edit state is set only after it.
        Initialize()
        m_Edit = True
        ' Keeps the room's FromWWXml flag so the edit can pass it on.
        m_FromWW = r.FromWWXml
        For i As Integer = 0 To r.WallCount - 1
            Dim wall As Objects.Wall = r(i)
            Dim w As New WallStruct
            ' -1 marks a structure held by name and U and not by list id, so the wall keeps its
            ' layered structure even if that name is missing from the list.
            w.Laminated = -1
            w.LaminatedName = wall.LaminatedName
            w.U = wall.LaminatedU
            w.Siting = wall.Siting
            w.Inner = wall.Inner
            w.BesideTemperature = wall.BesideTemperature
            ' A wall counts as heated only when it is inner and its beside temperature is "" or
            ' "-". An inner wall beside "18" is not heated, and neither is an outer wall with "".
            w.Heated = wall.Inner AndAlso (wall.BesideTemperature = "" OrElse wall.BesideTemperature = "-")
            w.FloorLevel = wall.FloorLevel
            w.FloorLevel_ = wall.FloorLevel_
            w.Inclination = wall.Inclination
            For j As Integer = 0 To wall.OpeningCount - 1
                Dim o As New OpeningStruct
                o.OpeningType = wall(j).OpeningType
                o.Width = wall(j).Width
                o.Height = wall(j).Height
                o.U = wall(j).U
                o.Piece = wall(j).Piece
                ' m_OpeningCounter is shared by every wall and never reset here, so keys stay
                ' unique across the whole form. Starting from c, a wall with 2 openings gets c and
                ' c+1, and a next wall with 3 gets c+2 to c+4.
                w.m_Openings.Add(m_OpeningCounter, o)
                m_OpeningCounter += 1
            Next
            ' AddWall is called only after all of the wall's openings are in w.m_Openings, so the
            ' wall is added complete.
            AddWall(w)
        Next
    End Sub
End Class
