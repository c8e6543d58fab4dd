' Models a heated room placed in a drawing as a block. It keeps the room's thermal inputs, its
' walls with their openings, its outline edges, and a list of the heaters and coolers assigned to
' it, each identified by a drawing handle. Values arrive by name through SetValue, either from a
' RoomForm via Initialize or through the base wrapper's persistence. Walls are first built from a
' form plus an EdgeJig and are later edited in place by UpdateWalls(form), and CalculatePower then
' turns floor, roof, walls, openings and air exchange into a heating requirement. Correct and
' EraseHeater keep the heater and cooler lists in step with the equipment in the drawing and store
' the recalculated power.
Option Compare Text

Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.ApplicationServices
Imports WeltaVex.Drawing


Namespace Objects

    ''' <summary>
    ''' Helyiség
    ''' </summary>
    Public Class Room
        Inherits WeltaVex.Objects.Wrapper
        Implements WeltaVex.Objects.IListBackDoorUpdateable

        ''' <summary>
        ''' Name, number and type are only assigned through SetValue; the read-only properties below
        ''' expose them.
        ''' </summary>
        Private m_RoomName As String
        Private m_RoomNumber As String
        Private m_RoomType As Integer

        ''' <summary>
        ''' Both temperatures feed every temperature difference in CalculatePower and
        ''' Filtration_HeatingPower.
        ''' </summary>
        Private m_Temperature As Double
        Private m_OuterTemperature As Double
        ''' <summary>
        ''' Lengths multiplied by RoomHeight are divided by 1000000 in CalculatePower, while
        ''' Filtration_Calculated divides RoomHeight by 1000.
        ''' </summary>
        Private m_RoomHeight As Double
        ''' <summary>
        ''' CalculatePower divides the summed power by this value as its last step before rounding.
        ''' </summary>
        Private m_TimeFactor As Integer
        Private m_OtherPower As Double
        ''' <summary>
        ''' Flag that enables the sun-gain subtraction for openings; the gain itself is written to
        ''' m_SunHeatingPower_Value by EraseHeater.
        ''' </summary>
        Private m_SunHeatingPower As Boolean
        Private m_SunHeatingPower_Value As Double

        Private m_FloorU As Double
        ''' <summary>
        ''' Stored as text: when it is empty, CalculatePower uses OuterTemperature instead;
        ''' otherwise the text is converted to Double.
        ''' </summary>
        Private m_FloorTemperature As String
        Private m_FloorName As String

        Private m_RoofU As Double
        ''' <summary>
        ''' Same rule as the floor temperature: empty text falls back to OuterTemperature.
        ''' </summary>
        Private m_RoofTemperature As String
        Private m_RoofName As String

        ''' <summary>
        ''' Air-exchange mode 0, 1 or 2, which selects the formula in Filtration_Calculated and the
        ''' text in FiltrationValue_Display.
        ''' </summary>
        Private m_Filtration As Integer
        Private m_FiltrationValue As Double
        ''' <summary>
        ''' Person count, used only by mode 1.
        ''' </summary>
        Private m_FiltrationPerson As Integer

        ''' <summary>
        ''' Multiplied by FloorU and RoofU, and by FiltrationValue in mode 0.
        ''' </summary>
        Private m_Area As Double
        ''' <summary>
        ''' Result of CalculatePower as stored by EraseHeater; CalculatePower returns it unchanged
        ''' for rooms loaded from an XML source.
        ''' </summary>
        Private m_HeatingPower As Double
        Private m_HeatLoad As Integer
        ''' <summary>
        ''' Starts at 26 until SetValue or the CoolingTemp setter replaces it.
        ''' </summary>
        Private m_CoolingTemp As Integer = 26

        ''' <summary>
        ''' Placement copied from the block reference in SetBlock; CanMirror tests this position.
        ''' </summary>
        Private m_Position As Point3d
        Private m_Rotation As Double
        Private m_Normal As Vector3d

        ''' <summary>
        ''' Protected, and created in each constructor rather than inline, so every instance has an
        ''' empty list before UpdateWalls or AddItem fill it.
        ''' </summary>
        Protected m_Walls As Generic.List(Of Objects.Wall)
        ''' <summary>
        ''' Heater entries matched to equipment by drawing handle; entries whose handle value is 0
        ''' are dropped by AddItem and CheckHeaters.
        ''' </summary>
        Private m_Heaters As New Generic.List(Of HeaterItem)
        ''' <summary>
        ''' Cooler entries, keyed by handle like the heaters and holding both a heated and a cooled
        ''' power.
        ''' </summary>
        Private m_Coolers As New Generic.List(Of CoolerItem)

        '****SUPPORT OF passing RoomType table values TO Room****
        Private m_WWSourceFile As String = ""
        ''' <summary>
        ''' The empty default keeps FromWWXml False for rooms that never received a source file.
        ''' </summary>
        Private m_WWSourceItemID As String = ""
        Private m_WWRoomType As String = ""
        Private m_WWArea As Double = 0
        ''' <summary>
        ''' Stored and exposed through the WWGrArea property; nothing else in this class reads it.
        ''' </summary>
        Private m_WWGrArea As Boolean = False
        ''' <summary>
        ''' Outline edges filled by UpdateWallsWW and AddItem("WEdges"); they carry geometry only.
        ''' </summary>
        Protected m_WEdges As New Generic.List(Of WEdge)

        ''' <summary>
        ''' Constructor for a new room with no walls.
        ''' </summary>
        Public Sub New()
            MyBase.New()
            m_Walls = New Generic.List(Of Wall)
        End Sub

        ''' <summary>
        ''' Constructor for a room bound to an existing drawing handle, again starting with an empty
        ''' wall list.
        ''' </summary>
        Public Sub New(ByVal h As Handle)
            MyBase.New(h)
            m_Walls = New Generic.List(Of Wall)
        End Sub


        ''' <summary>
        ''' Copies the handle and placement from the block reference; this must run before Position,
        ''' Normal or Rotation are read, and CanMirror depends on the position.
        ''' </summary>
        Public Sub SetBlock(ByVal br As BlockReference)
            m_Handle = br.Handle
            m_Position = br.Position
            m_Normal = br.Normal
            m_Rotation = br.Rotation
        End Sub

        ''' <summary>
        ''' Every value goes through SetValue rather than the fields directly, so the base wrapper's
        ''' SetValue sees each name as well.
        ''' </summary>
        Public Sub Initialize(ByVal form As RoomForm)
            SetValue("RoomName", form.RoomName)
            SetValue("RoomNumber", form.Number)
            SetValue("RoomType", form.RoomType)
            SetValue("Temperature", form.Temperature)
            SetValue("OuterTemperature", form.OuterTemperature)
            SetValue("HeatLoad", form.HeatLoad)
            SetValue("CoolingTemp", form.CoolingTemp)
            SetValue("RoomHeight", form.RoomHeight)
            SetValue("TimeFactor", form.TimeFactor)
            SetValue("OtherPower", form.OtherPower)
            SetValue("SunHeatingPower", form.SunHeatingPower)

            SetValue("FloorU", form.FloorU)
            SetValue("FloorTemperature", form.FloorTemperature)
            SetValue("FloorName", form.FloorName)

            SetValue("RoofU", form.RoofU)
            SetValue("RoofTemperature", form.RoofTemperature)
            SetValue("RoofName", form.RoofName)

            SetValue("Filtration", form.Filtration)
            SetValue("FiltrationValue", form.FiltrationValue)
            SetValue("FiltrationPerson", form.FiltrationPerson)
        End Sub

        ''' <summary>
        ''' Falak adatainak módosítása
        ''' </summary>
        ''' <param name="form">RoomForm objektum</param>
        ''' <param name="jig">EdgeJig objektum</param>
        Public Sub UpdateWalls(ByVal form As RoomForm, ByVal walls As List(Of RoomForm.WallStr), ByVal jig As EdgeJig)
            ' Form wall idx and jig edge idx describe the same wall, so the jig must have at least
            ' walls.Count edges. New walls are appended to m_Walls, which is not cleared first.
            For idx As Integer = 0 To walls.Count - 1
                ' Each wall receives its list position as its index; WallsText later uses that
                ' index to place the wall's text.
                Dim w As Wall = New Wall(Me, idx)
                Dim e As EdgeJig.EdgeStr = jig(idx)
                ' The wall's form data supplies the construction values, and its geometry comes
                ' from the jig edge.
                Dim k As RoomForm.WallStr = walls(idx)

                w.SetValue("LaminatedU", k.U)
                w.SetValue("LaminatedName", k.LaminatedName)

                w.SetValue("Arc", e.Arc)
                w.SetValue("Siting", k.Siting)
                w.SetValue("StartPoint", e.StartPoint)
                w.SetValue("EndPoint", e.EndPoint)
                w.SetValue("StartAngle", e.StartAngle)
                w.SetValue("EndAngle", e.EndAngle)
                w.SetValue("Center", e.Center)
                w.SetValue("Radius", e.Radius)
                ' The wall type is looked up from the laminated-structure id through GetWallType
                ' and may be Nothing.
                w.SetValue("WallType", GetWallType(k.Laminated))
                w.SetValue("Inner", k.Inner)
                w.SetValue("BesideTemperature", k.BesideTemperature)
                w.SetValue("FloorLevel", k.FloorLevel)
                ' FloorLevel_ switches CalculatePower to its split-area formula, and FloorLevel
                ' gives the height of that split.
                w.SetValue("FloorLevel_", k.FloorLevel_)

                w.SetValue("Inclination", k.Inclination)

                Dim op As RoomForm.OpeningStr
                ' The opening list is cleared and then rebuilt from the form with indexes 0 to
                ' n-1.
                w.Clear("Opening")
                ' Openings are keyed by the wall struct's own Index, not by idx, so the form's
                ' numbering decides which openings a wall receives.
                For i As Integer = 0 To form.OpeningCount(k.Index) - 1
                    op = form.Opening(k.Index, i)
                    Dim o As New Opening(w, i)
                    o.SetValue("OpeningType", op.OpeningType)
                    o.SetValue("Width", op.Width)
                    o.SetValue("Height", op.Height)
                    o.SetValue("U", op.U)
                    o.SetValue("Piece", op.Piece)
                    w.AddItem("Opening", o)
                Next

                m_Walls.Add(w)
            Next
        End Sub

        ''' <summary>
        ''' Builds one WEdge per jig edge, copying only start, end, angles, centre and radius, and
        ''' appends it to m_WEdges without clearing the list.
        ''' </summary>
        Public Sub UpdateWallsWW(ByVal jig As EdgeJig)
            For idx As Integer = 0 To jig.EdgeCount - 1
                Dim k As EdgeJig.EdgeStr = jig(idx)
                Dim w As New WEdge(Me, idx)

                w.SetValue("StartPoint", k.StartPoint)
                w.SetValue("EndPoint", k.EndPoint)
                w.SetValue("StartAngle", k.StartAngle)
                w.SetValue("EndAngle", k.EndAngle)
                w.SetValue("Center", k.Center)
                w.SetValue("Radius", k.Radius)

                m_WEdges.Add(w)
            Next
        End Sub

        ''' <summary>
        ''' Edits the existing walls in place, so geometry is kept and only construction and opening
        ''' data change. The form must supply at least WallCount entries.
        ''' </summary>
        Public Sub UpdateWalls(ByVal form As RoomForm)
            For idx As Integer = 0 To WallCount - 1
                Dim w As Wall = Me(idx)
                Dim k As RoomForm.WallStr = form(idx)
                ' A Laminated id of -1 keeps the current name. WallType is still set from
                ' GetWallType(-1), which yields Nothing unless a record with id -1 exists.
                If k.Laminated <> -1 Then
                    w.SetValue("LaminatedName", k.LaminatedName)
                End If

                w.SetValue("LaminatedU", k.U)
                w.SetValue("Siting", k.Siting)
                w.SetValue("WallType", GetWallType(k.Laminated))
                w.SetValue("Inner", k.Inner)
                w.SetValue("BesideTemperature", k.BesideTemperature)
                w.SetValue("FloorLevel", k.FloorLevel)
                w.SetValue("FloorLevel_", k.FloorLevel_)

                w.SetValue("Inclination", k.Inclination)

                Dim op As RoomForm.OpeningStr
                ' Openings are rebuilt from scratch on every update, so removing an opening on the
                ' form removes it here.
                w.Clear("Opening")
                For i As Integer = 0 To form.OpeningCount(k.Index) - 1
                    op = form.Opening(k.Index, i)
                    Dim o As New Opening(w, i)
                    o.SetValue("OpeningType", op.OpeningType)
                    o.SetValue("Width", op.Width)
                    o.SetValue("Height", op.Height)
                    o.SetValue("U", op.U)
                    o.SetValue("Piece", op.Piece)
                    w.AddItem("Opening", o)
                Next

                m_Walls(idx) = w
            Next
        End Sub

        ''' <summary>
        ''' Helyiség fűtő szükségletének kiszámítása
        ''' </summary>
        ''' <param name="sunheatingpowervalue">Benapozás értéke</param>
        Public Function CalculatePower(ByRef sunheatingpowervalue As Double) As Double
            ' Rooms loaded from an XML source keep their stored HeatingPower; in that case the
            ' ByRef sun value is left as the caller passed it.
            If FromWWXml Then
                Return HeatingPower
            End If

            ' Sum of losses in the same units as the stored HeatingPower; each part below adds U
            ' times area times temperature difference.
            Dim val As Double = 0
            Dim power As Double = 0

            'padló
            If FloorTemperature = "" Then
                power = OuterTemperature
            Else
                ' Non-empty text is converted to Double implicitly, so it must hold a number, or
                ' the conversion throws.
                power = FloorTemperature
            End If
            ' For example, FloorU 0.3, Area 20, Temperature 20 and FloorTemperature "10" add 0.3 *
            ' 20 * 10 = 60.
            val += FloorU * Area * (Temperature - power)

            'mennyezet
            If RoofTemperature = "" Then
                power = OuterTemperature
            Else
                power = RoofTemperature
            End If
            val += RoofU * Area * (Temperature - power)

            Dim w As Wall
            Dim o As WeltaVex.Objects.Opening
            Dim l As Double
            Dim fa As Double
            Dim alperm As Double
            ' Example wall: length 4000, RoomHeight 2500, outer, LaminatedU 0.5, one 1000 x 1500
            ' opening with U 1.2, at 20 inside and -15 outside. The opening adds 63, its edge term
            ' 26.25 and the net wall 148.75.
            For Each w In m_Walls
                l = w.Length
                ' Throws before any temperature logic when an opening does not fit, so one bad
                ' wall aborts the whole calculation.
                Wall_Opening_SizeCheck(w, l)

                power = OuterTemperature
                ' An inner wall with no neighbour temperature gives a difference of zero, so it
                ' adds nothing; a neighbour temperature replaces that.
                If w.Inner = True Then
                    power = Temperature

                    ' Both "" and "-" mean that no neighbour temperature is set. And evaluates
                    ' both sides here.
                    If w.BesideTemperature <> "" And w.BesideTemperature <> "-" Then
                        power = w.BesideTemperature
                    End If
                End If

                ' Gross wall area scaled by 1/1000000; in the example, 4000 * 2500 / 1000000 = 10.
                alperm = l * RoomHeight / 1000000

                For i As Integer = 0 To w.OpeningCount - 1
                    o = w(i)
                    ' Openings are cut out of the wall area, leaving 10 - 1.5 = 8.5 in the
                    ' example.
                    alperm -= o.Piece * o.Height * o.Width / 1000000

                    ' Heat lost through the opening itself: 35 * 1.2 * 1.5 = 63 in the example.
                    val += (Temperature - power) * o.U * (o.Piece * o.Height * o.Width) / 1000000

                    If w.Inner = False Then
                        ' Outer walls only: the opening perimeter divided by 1000, times 0.15 and
                        ' the temperature difference. In the example, (3000 + 2000) / 1000 * 0.15
                        ' * 35 = 26.25 per piece.
                        val += o.Piece * (((o.Height * 2 + o.Width * 2) / 1000 * 0.15) * (Temperature - power))
                    End If

                    ' The sun gain is added to the ByRef total and subtracted from the loss by the
                    ' same amount, so callers must pass a zero-initialised variable to get this
                    ' room's gain alone.
                    If SunHeatingPower Then
                        'az itteni értéket csak összegyűjtjük
                        sunheatingpowervalue += GetSitingSunValue(w.Siting) * (o.Piece * o.Height * o.Width) / 1000000

                        val -= GetSitingSunValue(w.Siting) * (o.Piece * o.Height * o.Width) / 1000000

                    End If
                Next

                ' The wall area is split at FloorLevel. The band of height FloorLevel (fa) is
                ' computed against a fixed 10 degrees, and the rest of the net area against the
                ' chosen temperature.
                If w.FloorLevel_ = True Then
                    ' For example, FloorLevel 500 on a 4000 wall gives fa = 2, so with alperm 8.5
                    ' the remaining 6.5 uses the normal difference.
                    fa = w.FloorLevel * l / 1000000
                    val += (Temperature - 10) * w.LaminatedU * fa
                    val += (Temperature - power) * w.LaminatedU * (alperm - fa)
                Else
                    val += (Temperature - power) * w.LaminatedU * alperm
                End If

            Next

            ' Air-exchange loss is added once per room, after all walls.
            val += Filtration_HeatingPower

            val -= OtherPower
            ' The division is on Double, so a TimeFactor of 0 gives infinity or NaN instead of
            ' throwing.
            val /= TimeFactor
            ' Math.Round with 0 digits rounds midpoints to even, for example 148.5 to 148 and
            ' 149.5 to 150.
            Return Math.Round(val, 0)
        End Function

        ''' <summary>
        ''' Looks up the laminated-structure id in the user table and returns its "type" field, or
        ''' Nothing when no record matches.
        ''' </summary>
        Private Function GetWallType(ByVal id As Integer) As Object
            Dim t As WeltaVex.Database.Table = WeltaVex.Database.DatabaseManager.Instance.UserTable("laminatedstructures")
            Dim i As WeltaVex.Database.Table.Index = t.GetIndex("id", "id")

            i.SetFilter(id)

            If i.FilterDataSet.RecordCount > 0 Then
                Return i.FilterDataSet.Fields.FieldByName("type").Value
            End If

            Return Nothing
        End Function

        ''' <summary>
        ''' Returns the language-specific siting name for WallsText, or Nothing when the id has no
        ''' record.
        ''' </summary>
        Private Function GetSiting(ByVal id As Integer) As Object
            Dim t As WeltaVex.Database.Table = WeltaVex.Database.DatabaseManager.Instance.Item("siting")
            Dim i As WeltaVex.Database.Table.Index = t.GetIndex("id", "id")

            i.SetFilter(id)

            If i.FilterDataSet.RecordCount > 0 Then
                Return i.FilterDataSet.Fields.FieldByNameLang("name").Value
            End If

            Return Nothing
        End Function

        ''' <summary>
        ''' Maps the siting record's "degree" field to a per-area sun value. Missing records,
        ''' unlisted degrees and any exception all give 0.
        ''' </summary>
        Private Function GetSitingSunValue(ByVal id As Integer) As Double
            Try
                Dim t As WeltaVex.Database.Table = WeltaVex.Database.DatabaseManager.Instance.Item("siting")
                Dim i As WeltaVex.Database.Table.Index = t.GetIndex("id", "id")

                i.SetFilter(id)

                If i.FilterDataSet.RecordCount > 0 Then
                    Dim v As Double = 0
                    ' CType to Integer rounds a fractional degree and throws on non-numeric data;
                    ' the throw is caught below.
                    Dim f As Integer = CType(i.FilterDataSet.Fields.FieldByNameLang("degree").Value, Integer)
                    ' 180 gives 35; 135 and 225 give 25; 90 and 270 give 12.5. For example, a 2 m²
                    ' opening at 135 degrees subtracts 50.
                    If f = 180 Then
                        v = 35
                    ElseIf f = 135 Or f = 225 Then
                        v = 25
                    ElseIf f = 90 Or f = 270 Then
                        v = 12.5
                    End If
                    Return v
                Else
                    Return 0
                End If
            Catch ex As System.Exception
                Return 0
            End Try
        End Function

        ''' <summary>
        ''' Validates the openings against wall length l and RoomHeight and throws with a message
        ''' naming the wall and opening. The single-opening checks ignore Piece, and only the total
        ''' multiplies by it.
        ''' </summary>
        Private Sub Wall_Opening_SizeCheck(ByVal w As Wall, ByVal l As Double)
            Dim a As Double = 0
            For i As Integer = 0 To w.OpeningCount - 1
                Dim o As Opening = w(i)
                If o.Height * o.Width > l * RoomHeight Then
                    Throw New System.Exception("A nyílászáró területe nagyobb, mint a fal területe! (" & w.LaminatedName & ", " & o.OpeningType & ")")
                End If
                If o.Width > l Then
                    Throw New System.Exception("A nyílászáró szélesebb, mint a fal! (" & w.LaminatedName & ", " & o.OpeningType & ")")
                End If
                If o.Height > RoomHeight Then
                    Throw New System.Exception("A nyílászáró magasabb, mint a fal! (" & w.LaminatedName & ", " & o.OpeningType & ")")
                End If
                ' For example, wall 4000 x 2500 = 10,000,000: three pieces of 1500 x 1000 give
                ' 4,500,000 and pass, while seven pieces give 10,500,000 and throw below.
                a += o.Piece * o.Height * o.Width
            Next

            If a > l * RoomHeight Then
                Throw New System.Exception("A nyílászárók összterülete nagyobb, mint a fal területe! (" & w.LaminatedName & ")")
            End If
        End Sub

        ''' <summary>
        ''' WrapperProperty attributes give the category, display name and description.
        ''' Visible:=False, Store:=False and Domain options appear on other properties.
        ''' </summary>
        <WeltaVex.Objects.WrapperProperty(Category:="Helyiség", Name:="Név", Description:="Helyiség név")> _
        Public ReadOnly Property RoomName() As String
            Get
                ' Read-only here; the value changes only through SetValue("RoomName").
                Return m_RoomName
            End Get
        End Property

        <WeltaVex.Objects.WrapperProperty(Category:="Helyiség", Name:="Sorszám", Description:="Helyiség szám")> _
        Public ReadOnly Property RoomNumber() As String
            Get
                ' Text, so any numbering format the form supplies is kept as is.
                Return m_RoomNumber
            End Get
        End Property

        <WeltaVex.Objects.WrapperProperty(Category:="Helyiség", Name:="Helyiségtípus", Description:="Helyiség típus", Domain:="RoomType")> _
        Public ReadOnly Property RoomType() As Integer
            Get
                ' Integer id displayed through the "RoomType" domain.
                Return m_RoomType
            End Get
        End Property

        <WeltaVex.Objects.WrapperProperty(Category:="Fizikai", Name:="Hőmérséklet", Description:="Hőmérséklet")> _
        Public ReadOnly Property Temperature() As Double
            Get
                ' The inside temperature, which every temperature difference starts from.
                Return m_Temperature
            End Get
        End Property

        <WeltaVex.Objects.WrapperProperty(Category:="Fizikai", Name:="Külső hőmérséklet", Description:="Külső hőmérséklet")> _
        Public ReadOnly Property OuterTemperature() As Double
            Get
                ' The default neighbour temperature for outer walls, and the floor and roof when
                ' their text is empty.
                Return m_OuterTemperature
            End Get
        End Property

        <WeltaVex.Objects.WrapperProperty(Category:="Helyiség", Name:="Magasság", Description:="Helyiség magasság")> _
        Public ReadOnly Property RoomHeight() As Double
            Get
                ' Shared by the wall-area formula, the opening size check and filtration mode 0.
                Return m_RoomHeight
            End Get
        End Property

        <WeltaVex.Objects.WrapperProperty(Category:="Fizikai", Name:="Idő tényező", Description:="Idő tényező")> _
        Public ReadOnly Property TimeFactor() As Integer
            Get
                ' Divisor applied to the summed power at the end of CalculatePower.
                Return m_TimeFactor
            End Get
        End Property

        <WeltaVex.Objects.WrapperProperty(Category:="Fizikai", Name:="Egyéb teljesítmény", Description:="Egyéb teljesítmény")> _
        Public ReadOnly Property OtherPower() As Double
            Get
                ' Subtracted from the loss total before the TimeFactor division.
                Return m_OtherPower
            End Get
        End Property

        <WeltaVex.Objects.WrapperProperty(Visible:=False)> _
        Public ReadOnly Property SunHeatingPower() As Boolean
            Get
                ' Hidden from display; it only switches the sun subtraction in CalculatePower.
                Return m_SunHeatingPower
            End Get
        End Property

        <WeltaVex.Objects.WrapperProperty(Category:="Fizikai", Name:="Benapozás", Description:="Benapozás")> _
        Public ReadOnly Property SunHeatingPower_Value() As Double
            Get
                ' Last sun gain collected by EraseHeater's recalculation.
                Return m_SunHeatingPower_Value
            End Get
        End Property

        <WeltaVex.Objects.WrapperProperty(Visible:=False)> _
        Public ReadOnly Property FloorU() As Double
            Get
                ' Hidden U value multiplied by Area for the floor loss.
                Return m_FloorU
            End Get
        End Property

        <WeltaVex.Objects.WrapperProperty(Visible:=False)> _
        Public ReadOnly Property FloorTemperature() As String
            Get
                ' Hidden text read by CalculatePower; empty means OuterTemperature.
                Return m_FloorTemperature
            End Get
        End Property

        <WeltaVex.Objects.WrapperProperty(Category:="Helyiség", Name:="Padló", Description:="Padló")> _
        Public ReadOnly Property FloorName() As String
            Get
                ' Display name only; CalculatePower does not read it.
                Return m_FloorName
            End Get
        End Property

        <WeltaVex.Objects.WrapperProperty(Visible:=False)> _
        Public ReadOnly Property RoofU() As Double
            Get
                ' Hidden U value multiplied by Area for the roof loss.
                Return m_RoofU
            End Get
        End Property

        <WeltaVex.Objects.WrapperProperty(Visible:=False)> _
        Public ReadOnly Property RoofTemperature() As String
            Get
                ' Hidden text with the same empty-means-outer rule as the floor.
                Return m_RoofTemperature
            End Get
        End Property

        <WeltaVex.Objects.WrapperProperty(Category:="Helyiség", Name:="Tető", Description:="Tető")> _
        Public ReadOnly Property RoofName() As String
            Get
                ' Display name only; CalculatePower does not read it.
                Return m_RoofName
            End Get
        End Property

        <WeltaVex.Objects.WrapperProperty(Category:="Fizikai", Name:="Légcsere", Description:="Légcsere", Domain:="RoomFiltration")> _
        Public ReadOnly Property Filtration() As Integer
            Get
                ' The mode drives both FiltrationValue_Display and Filtration_Calculated.
                Return m_Filtration
            End Get
        End Property

        <WeltaVex.Objects.WrapperProperty(Category:="Fizikai", Name:="Légcsere érték", Description:="Légcsere érték", Store:=False)> _
        Public ReadOnly Property FiltrationValue_Display() As String ' For display only 
            Get
                ' For example, mode 1 with value 30 and 2 persons shows "30 m³ 2 fő". CStr uses
                ' the current culture's number format.
                Select Case m_Filtration
                    Case 0
                        Return CStr(m_FiltrationValue) & " /óra"
                    Case 1
                        Return CStr(m_FiltrationValue) & " m³ " & CStr(m_FiltrationPerson) & " fő"
                    Case 2
                        Return CStr(m_FiltrationValue) & " m³/óra"
                    Case Else
                        Return ""
                End Select
            End Get
        End Property

        <WeltaVex.Objects.WrapperProperty(Category:="Fizikai", Name:="Légcsere érték", Description:="Légcsere érték", Store:=False, Visible:=False)> _
        Public ReadOnly Property Filtration_Calculated() As Double
            Get
                ' Modes outside 0 to 2 leave the value at 0, so no air-exchange loss is added.
                Dim val As Double = 0
                Select Case Filtration
                    Case 0
                        ' Mode 0: value times room volume, with Area times RoomHeight / 1000. For
                        ' example, 0.5 * 20 * 2500 / 1000 = 25.
                        val = FiltrationValue * Area * (RoomHeight / 1000)
                    Case 1
                        ' Mode 1: value per person times persons, for example 30 * 2 = 60.
                        val = FiltrationValue * FiltrationPerson
                    Case 2
                        val = FiltrationValue
                End Select
                Return val
            End Get
        End Property

        <WeltaVex.Objects.WrapperProperty(Category:="Fizikai", Name:="Légcsere érték", Description:="Légcsere érték", Store:=False, Visible:=False)> _
        Public ReadOnly Property Filtration_HeatingPower() As Double
            Get
                ' For example, 25 from mode 0 at 20 inside and -15 outside gives 25 * 1.2 * 35 /
                ' 3.6 ≈ 291.67, which CalculatePower adds.
                Return Filtration_Calculated * 1.2 * 1 * (Temperature - OuterTemperature) / 3.6
            End Get
        End Property

        <WeltaVex.Objects.WrapperProperty(Category:="Fizikai", Name:="Hőterhelés", Description:="Hőterhelés", Store:=True)> _
        Public Property HeatLoad() As Integer
            Get
                ' Read-write; both this setter and SetValue("HeatLoad") store into the same field.
                Return m_HeatLoad
            End Get
            Set(ByVal v As Integer)
                m_HeatLoad = v
            End Set
        End Property

        <WeltaVex.Objects.WrapperProperty(Category:="Fizikai", Name:="Hűtési hőmérséklet", Description:="Hűtési hőmérséklet", Store:=True)> _
        Public Property CoolingTemp() As Integer
            Get
                ' Defaults to 26 until it is set.
                Return m_CoolingTemp
            End Get
            Set(ByVal v As Integer)
                m_CoolingTemp = v
            End Set
        End Property

        <WeltaVex.Objects.WrapperProperty(Category:="Fizikai", Name:="Terület", Description:="Terület")> _
        Public ReadOnly Property Area() As Double
            Get
                ' Set only through SetValue("Area"); CalculatePower and filtration mode 0 read it.
                Return m_Area
            End Get
        End Property

        <WeltaVex.Objects.WrapperProperty(Category:="Fizikai", Name:="Hőszükséglet", Description:="Hőszükséglet")> _
        Public ReadOnly Property HeatingPower() As Double
            Get
                ' Stored result of CalculatePower; CalculatePower also returns it directly for
                ' XML-sourced rooms.
                Return m_HeatingPower
            End Get
        End Property

        <WeltaVex.Objects.WrapperProperty(Category:="Fizikai", Name:="Kifűtött összteljesítmény", Description:="Kifűtött összteljesítmény")> _
        Public ReadOnly Property HeatedPower() As Double
            Get
                ' Sums only heaters whose handle value is non-zero, which skips entries not yet
                ' bound to equipment.
                Dim h As Double = 0
                For Each hi As HeaterItem In m_Heaters
                    If hi.Handle.Value <> 0 Then
                        h += hi.HeatedPower
                    End If
                Next
                Return h
            End Get
        End Property

        <WeltaVex.Objects.WrapperProperty(Category:="Fizikai", Name:="Felületi hűtési teljesítmény", Description:="Felületi hűtési teljesítmény", Store:=False)> _
        Public ReadOnly Property SurfaceCooledPower() As Double
            Get
                ' Cooled power of each cooler with a non-zero handle.
                Dim h As Double = 0
                For Each hi As CoolerItem In m_Coolers
                    If hi.Handle.Value <> 0 Then
                        h += hi.CooledPower
                    End If
                Next
                Return h
            End Get
        End Property

        <WeltaVex.Objects.WrapperProperty(Category:="Fizikai", Name:="Felületi fűtési teljesítmény", Description:="Felületi fűtési teljesítmény", Store:=False)> _
        Public ReadOnly Property SurfaceHeatedPower() As Double
            Get
                ' Coolers also carry a heated power; this sums that value, not the heater list.
                Dim h As Double = 0
                For Each hi As CoolerItem In m_Coolers
                    If hi.Handle.Value <> 0 Then
                        h += hi.HeatedPower
                    End If
                Next
                Return h
            End Get
        End Property

        <WeltaVex.Objects.WrapperProperty(Category:="Geometria", Name:="Pozíció", Description:="Elem poziciója")> _
        Public ReadOnly Property Position() As Point3d
            Get
                ' Set from the block reference or SetValue("Position"); CanMirror tests it.
                Return m_Position
            End Get
        End Property

        <WeltaVex.Objects.WrapperProperty(Category:="Geometria", Name:="Normális", Description:="Elem normál vektora")> _
        Public ReadOnly Property Normal() As Vector3d
            Get
                ' Normal copied from the block reference in SetBlock.
                Return m_Normal
            End Get
        End Property

        <WeltaVex.Objects.WrapperProperty(Category:="Geometria", Name:="Forgatás", Description:="Normál vektor körüli elforgatás")> _
        Public ReadOnly Property Rotation() As Double
            Get
                ' Rotation copied from the block reference in SetBlock.
                Return m_Rotation
            End Get
        End Property

        Public ReadOnly Property WallCount() As Integer
            Get
                ' Count that the Walls list attribute and the wall loops use.
                Return m_Walls.Count
            End Get
        End Property

        <WeltaVex.Objects.WrapperObjectList("WallCount")> _
        Default Public ReadOnly Property Walls(ByVal idx As Integer) As Wall
            Get
                ' Unlike Coolers and Heaters, an out-of-range index throws here instead of
                ' returning Nothing.
                Return m_Walls(idx)
            End Get
        End Property

        <WeltaVex.Objects.WrapperProperty(Category:="Helyiség", Name:="Falak", Description:="Falak", Store:=False)> _
        Public ReadOnly Property WallsText() As String()
            Get
                ' With no walls this declares an empty array, because the upper bound is -1.
                Dim v(m_Walls.Count - 1) As String
                For Each w As Wall In m_Walls
                    ' Text is placed by each wall's own Index, so indexes must be 0 to Count-1; a
                    ' duplicate overwrites and a gap stays Nothing.
                    v(w.Index) = w.LaminatedName & " " & w.LaminatedU.ToString

                    Dim s As Object = GetSiting(w.Siting)
                    If s IsNot Nothing Then
                        v(w.Index) &= ", " & s.ToString
                    End If

                    'nyílászárók
                    If w.OpeningCount > 0 Then
                        v(w.Index) &= "; Nyílások: "
                        Dim o As Opening
                        For i As Integer = 0 To w.OpeningCount - 1
                            If i <> 0 Then
                                v(w.Index) &= ", "
                            End If
                            o = w(i)
                            ' Each opening is written as "pieces type (widthXheight) U", for
                            ' example "2 window (1000X1500) 1.2".
                            v(w.Index) &= o.Piece.ToString & " " & o.OpeningType & " (" & o.Width.ToString & "X" & o.Height.ToString & ") " & o.U.ToString
                        Next
                    End If
                Next
                Return v
            End Get
        End Property

        Public ReadOnly Property CoolerCount() As Integer
            Get
                ' Count that the Coolers list attribute and Correct's cooler loop use.
                Return m_Coolers.Count
            End Get
        End Property

        <WeltaVex.Objects.WrapperObjectList("CoolerCount")> _
        Public ReadOnly Property Coolers(ByVal idx As Integer) As WeltaVex.Objects.CoolerItem
            Get
                ' Returns Nothing for any index outside 0 to Count-1 instead of throwing.
                If -1 < idx And idx < m_Coolers.Count Then
                    Return m_Coolers(idx)
                Else
                    Return Nothing
                End If
            End Get
        End Property

        Public ReadOnly Property HeaterCount() As Integer
            Get
                ' Count that the Heaters list attribute and Correct's heater loop use.
                Return m_Heaters.Count
            End Get
        End Property

        <WeltaVex.Objects.WrapperObjectList("HeaterCount")> _
        Public ReadOnly Property Heaters(ByVal idx As Integer) As WeltaVex.Objects.HeaterItem
            Get
                ' Returns Nothing for any index outside 0 to Count-1 instead of throwing.
                If -1 < idx And idx < m_Heaters.Count Then
                    Return m_Heaters(idx)
                Else
                    Return Nothing
                End If
            End Get
        End Property

        <WeltaVex.Objects.WrapperProperty(Category:="Helyiség", Name:="Fűtőelemek", Description:="Fűtőelemek", Store:=False)> _
        Public ReadOnly Property Heaters() As String()
            Get
                ' One line per heater, for example "Type: 1500 W", or just "1500 W" when the
                ' handle is not a NonPipe.
                Dim v(m_Heaters.Count - 1) As String
                Dim i As Integer = 0

                ' Bulk retrieval by handle runs inside a cache session, and the Finally block ends
                ' the session even if a lookup throws.
                WrapperCache.Instance.StartCache(WeltaVex.Drawing.DrawingManager.Instance.Document)

                Try
                    For Each hi As HeaterItem In m_Heaters

                        Dim o As Objects.Wrapper = WrapperCache.Instance.Retrieve(WeltaVex.Drawing.DrawingManager.Instance.Document, hi.Handle, False)
                        Dim np As NonPipe = TryCast(o, NonPipe)
                        If np IsNot Nothing Then
                            ' v(i) starts as Nothing; VB string concatenation treats Nothing as
                            ' empty, so &= builds the line from scratch.
                            v(i) &= WeltaVex.Database.DatabaseManager.Instance.GetTypeNameById(np.TypeName).ToString & ": "
                        End If

                        v(i) &= hi.HeatedPower.ToString & " W"
                        i += 1

                    Next
                Finally
                    WrapperCache.Instance.EndCache(WeltaVex.Drawing.DrawingManager.Instance.Document)
                End Try

                Return v
            End Get
        End Property

        <WeltaVex.Objects.WrapperProperty(Category:="Helyiség", Name:="Felület h/f teljesítmények", Description:="Felület h/f teljesítmények", Store:=False)> _
        Public ReadOnly Property SurfaceHC() As String()
            Get
                Dim v(m_Coolers.Count - 1) As String
                Dim i As Integer = 0
                For Each hi As CoolerItem In m_Coolers
                    ' F2 gives two decimals, for example heated 120.5 and cooled 80 produce
                    ' "120.50W / 80.00W".
                    v(i) &= String.Format("{0:F2}W / {1:F2}W", hi.HeatedPower, hi.CooledPower)
                    i += 1
                Next

                Return v
            End Get
        End Property

        <WeltaVex.Objects.WrapperProperty(Category:="Helyiség", Visible:=False)> _
        Public ReadOnly Property FiltrationValue() As Double
            Get
                ' Hidden raw value whose meaning depends on the Filtration mode.
                Return m_FiltrationValue
            End Get
        End Property

        <WeltaVex.Objects.WrapperProperty(Category:="Helyiség", Visible:=False)> _
        Public ReadOnly Property FiltrationPerson() As Integer
            Get
                ' Hidden person count for mode 1.
                Return m_FiltrationPerson
            End Get
        End Property

        '****SUPPORT OF passing RoomType table values TO Room****
        <WeltaVex.Objects.WrapperProperty(Category:="Helyiség", Visible:=False)> _
        Public ReadOnly Property WWSourceFile() As String
            Get
                ' A non-empty value makes FromWWXml True and switches CalculatePower to returning
                ' the stored HeatingPower.
                Return m_WWSourceFile
            End Get
        End Property

        <WeltaVex.Objects.WrapperProperty(Category:="Helyiség", Visible:=False)> _
        Public ReadOnly Property WWSourceItemID() As String
            Get
                ' Item identifier stored alongside the XML source file.
                Return m_WWSourceItemID
            End Get
        End Property

        Public ReadOnly Property FromWWXml() As Boolean
            Get
                ' Nothing also compares equal to "" here, so only a real file name counts.
                Return WWSourceFile <> ""
            End Get
        End Property

        <WeltaVex.Objects.WrapperProperty(Category:="Helyiség", Name:="Helyiségtípus XML", Description:="Helyiség típus")> _
        Public ReadOnly Property WWRoomType() As String
            Get
                ' Room type text from the XML source, shown separately from the integer RoomType.
                Return m_WWRoomType
            End Get
        End Property

        <WeltaVex.Objects.WrapperProperty(Category:="Fizikai", Name:="Terület XML", Description:="Terület")> _
        Public ReadOnly Property WWArea() As Double
            Get
                ' Area from the XML source, shown separately from Area; CalculatePower does not
                ' read it.
                Return m_WWArea
            End Get
        End Property

        Public ReadOnly Property WEdgesCount() As Integer
            Get
                ' Count that the WEdges list attribute uses.
                Return m_WEdges.Count
            End Get
        End Property

        <WeltaVex.Objects.WrapperObjectList("WEdgesCount")> _
        Public ReadOnly Property WEdges(ByVal idx As Integer) As WEdge
            Get
                ' An out-of-range index throws, as with Walls.
                Return m_WEdges(idx)
            End Get
        End Property

        <WeltaVex.Objects.WrapperProperty(Category:="Fizikai", Name:="Hőterhelés", Description:="Hőterhelés", Store:=True, Visible:=False)> _
        Public Property WWGrArea() As Boolean
            Get
                ' Stored flag, also settable through SetValue("WWGrArea").
                Return m_WWGrArea
            End Get
            Set(ByVal v As Boolean)
                m_WWGrArea = v
            End Set
        End Property

        ''' <summary>
        ''' Reconciles heater and cooler entries with the equipment found by handle. Matching
        ''' radiators, floor heating and DryWetField objects refresh the stored powers; handles that
        ''' resolve to nothing suitable are collected for removal.
        ''' </summary>
        Public Overrides Sub Correct(ByVal doc As Autodesk.AutoCAD.ApplicationServices.Document)
            MyBase.Correct(doc)

            ' Handles are collected and removed after both loops, because the loops walk the lists
            ' by index up to a count taken at the start.
            Dim hl As New List(Of Handle)
            For i As Integer = 0 To HeaterCount - 1
                Dim hi As WeltaVex.Objects.HeaterItem = Heaters(i)

                Dim e As Objects.Wrapper = WrapperCache.Instance.Retrieve(doc, hi.Handle, False)
                Dim eq As WeltaVex.Objects.Equipment = TryCast(e, WeltaVex.Objects.Equipment)
                ' A handle that does not resolve to Equipment is queued rather than removed inside
                ' this loop.
                If eq Is Nothing Then
                    hl.Add(hi.Handle)
                Else
                    Dim f As FloorHeating = TryCast(eq, FloorHeating)
                    If f IsNot Nothing Then
                        ' SetHeaterValues marks the document modified only when the power differs.
                        SetHeaterValues(doc, hi, i, f.HeatingPower)
                    End If
                    Dim r As WeltaVex.Objects.Radiator = TryCast(eq, WeltaVex.Objects.Radiator)
                    If r IsNot Nothing Then
                        SetHeaterValues(doc, hi, i, r.HeatingPower)
                    End If
                End If
            Next

            For i As Integer = 0 To CoolerCount - 1
                Dim hi As WeltaVex.Objects.CoolerItem = Coolers(i)

                Dim e As Objects.Wrapper = WrapperCache.Instance.Retrieve(doc, hi.Handle, False)
                Dim eq As WeltaVex.DryWetField = TryCast(e, WeltaVex.DryWetField)
                If eq Is Nothing Then
                    hl.Add(hi.Handle)
                Else
                    ' Both powers are compared, so a change in either one updates the entry.
                    SetCoolerValues(doc, hi, i, eq.HeatingPower, eq.CoolingPower)
                End If
            Next

            For Each h As Handle In hl
                ' EraseHeater recalculates HeatingPower and calls Modified on every call; a result
                ' of -1 means no heater matched the handle.
                If -1 < EraseHeater(h, doc) Then
                    Modified(doc)
                End If
            Next
        End Sub

        ''' <summary>
        ''' Removes entries whose handle value is 0. The step back after RemoveAt keeps i on the
        ''' element that shifted into place, so with handles [5,0,0,7] both zeros go and [5,7]
        ''' remain.
        ''' </summary>
        Public Sub CheckHeaters()
            Dim i As Integer = 0
            ' While re-reads HeaterCount on each pass, so the bound shrinks with every removal;
            ' the remaining items keep their stored Index values.
            While i < HeaterCount
                If m_Heaters(i).Handle.Value = 0 Then
                    m_Heaters.RemoveAt(i)
                    i -= 1
                End If
                i += 1
            End While
        End Sub

        ''' <summary>
        ''' Same removal scheme as CheckHeaters, applied to the coolers.
        ''' </summary>
        Public Sub CheckCoolers()
            Dim i As Integer = 0
            While i < CoolerCount
                If m_Coolers(i).Handle.Value = 0 Then
                    m_Coolers.RemoveAt(i)
                    i -= 1
                End If
                i += 1
            End While
        End Sub

        Private Sub SetHeaterValues(ByVal doc As Autodesk.AutoCAD.ApplicationServices.Document, ByVal h As WeltaVex.Objects.HeaterItem, ByVal i As Integer, ByVal hp As Double)
            ' Exact Double comparison, so any change, however small, writes the value and marks
            ' the document modified.
            If h.HeatedPower <> hp Then
                h.SetValue("HeatedPower", hp)

                ' The entry is written back at position i, so i must be the heater's current list
                ' position, as the loop in Correct supplies.
                m_Heaters(i) = h

                Modified(doc)
            End If
        End Sub

        Private Sub SetCoolerValues(ByVal doc As Autodesk.AutoCAD.ApplicationServices.Document, ByVal h As WeltaVex.Objects.CoolerItem, ByVal i As Integer, ByVal hp As Double, ByVal cp As Double)
            ' Either power differing triggers the update and Modified.
            If h.CooledPower <> cp OrElse h.HeatedPower <> hp Then
                h.SetValue("HeatedPower", hp)
                h.SetValue("CooledPower", cp)

                m_Coolers(i) = h

                Modified(doc)
            End If
        End Sub

        ''' <summary>
        ''' All three public overloads forward the equipment's handle and HeatingPower to the shared
        ''' upsert.
        ''' </summary>
        Public Sub SetHeater(ByVal r As WeltaVex.Objects.IHeating)
            SetHeater(r.Handle, r.HeatingPower)
        End Sub

        Public Sub SetHeater(ByVal r As WeltaVex.Objects.Radiator)
            SetHeater(r.Handle, r.HeatingPower)
        End Sub

        Public Sub SetHeater(ByVal r As WeltaVex.Objects.FloorHeating)
            SetHeater(r.Handle, r.HeatingPower)
        End Sub

        ''' <summary>
        ''' Insert or update by handle: an existing entry keeps its position, and a new one is
        ''' created with index HeaterCount, which matches its position after Add.
        ''' </summary>
        Private Sub SetHeater(ByVal h As Handle, ByVal hp As Double)
            Dim i As Integer = HeaterIndexFromHandle(h)
            Dim hi As WeltaVex.Objects.HeaterItem

            If i <> -1 Then
                hi = m_Heaters(i)
            Else
                hi = New WeltaVex.Objects.HeaterItem(Me, HeaterCount)
            End If

            ' The handle is stored as its numeric Value, so later lookups compare handles.
            hi.SetValue("Handle", h.Value)
            hi.SetValue("HeatedPower", hp)

            If i <> -1 Then
                m_Heaters(i) = hi
            Else
                m_Heaters.Add(hi)
            End If
        End Sub

        ''' <summary>
        ''' A DryWetField supplies both the heating and the cooling power.
        ''' </summary>
        Public Sub SetCooler(ByVal group As DryWetField)
            SetCooler(group.Handle, group.HeatingPower, group.CoolingPower)
        End Sub

        ''' <summary>
        ''' Insert or update by handle, as for heaters, with a new entry's index equal to its
        ''' position after Add.
        ''' </summary>
        Private Sub SetCooler(ByVal h As Handle, ByVal hp As Double, ByVal cp As Double)
            Dim i As Integer = CoolerIndexFromHandle(h)
            Dim ci As WeltaVex.Objects.CoolerItem

            If i <> -1 Then
                ci = m_Coolers(i)
            Else
                ci = New WeltaVex.Objects.CoolerItem(Me, CoolerCount)
            End If

            ci.SetValue("Handle", CType(h.Value, Long))
            ci.SetValue("HeatedPower", hp)
            ci.SetValue("CooledPower", cp)

            If i <> -1 Then
                m_Coolers(i) = ci
            Else
                m_Coolers.Add(ci)
            End If
        End Sub

        ''' <summary>
        ''' The public overloads forward the handle. The returned index is -1 when nothing was
        ''' removed.
        ''' </summary>
        Public Function EraseHeater(ByVal r As WeltaVex.Objects.IHeating, ByVal doc As Autodesk.AutoCAD.ApplicationServices.Document) As Integer
            Return EraseHeater(r.Handle, doc)
        End Function

        ''' <summary>
        ''' Removes by handle without recalculating HeatingPower.
        ''' </summary>
        Public Function EraseCooler(ByVal r As WeltaVex.DryWetField, ByVal doc As Autodesk.AutoCAD.ApplicationServices.Document) As Integer
            Return EraseCooler(r.Handle, doc)
        End Function

        Public Function EraseHeater(ByVal r As WeltaVex.Objects.Radiator, ByVal doc As Autodesk.AutoCAD.ApplicationServices.Document) As Integer
            Return EraseHeater(r.Handle, doc)
        End Function

        Public Function EraseHeater(ByVal r As WeltaVex.Objects.FloorHeating, ByVal doc As Autodesk.AutoCAD.ApplicationServices.Document) As Integer
            Return EraseHeater(r.Handle, doc)
        End Function

        ''' <summary>
        ''' Removes the first heater with this handle, then always recalculates HeatingPower and the
        ''' sun gain and marks the document modified, even when no heater matched. If CalculatePower
        ''' throws, the heater is already removed and Modified is not reached.
        ''' </summary>
        Private Function EraseHeater(ByVal h As Handle, ByVal doc As Autodesk.AutoCAD.ApplicationServices.Document) As Integer
            Dim i As Integer = HeaterIndexFromHandle(h)
            If i >= m_Heaters.Count Then
                i = -1
            End If
            If i <> -1 Then
                m_Heaters.RemoveAt(i)
            End If

            ' The ByRef accumulator starts at zero, so SunHeatingPower_Value receives only this
            ' room's gain.
            Dim sunpowervalue As Double = 0
            SetValue("HeatingPower", CalculatePower(sunpowervalue))
            SetValue("SunHeatingPower_Value", sunpowervalue)

            Modified(doc)

            Return i
        End Function

        ''' <summary>
        ''' Returns the removed position or -1. The room's heating power is left as it is.
        ''' </summary>
        Private Function EraseCooler(ByVal h As Handle, ByVal doc As Autodesk.AutoCAD.ApplicationServices.Document) As Integer
            Dim i As Integer = CoolerIndexFromHandle(h)
            If i >= m_Coolers.Count Then
                i = -1
            End If
            If i <> -1 Then
                m_Coolers.RemoveAt(i)
            End If

            Modified(doc)

            Return i
        End Function

        ''' <summary>
        ''' Linear search where the first match wins, so a duplicated handle always resolves to the
        ''' earlier entry.
        ''' </summary>
        Private Function HeaterIndexFromHandle(ByVal h As Handle) As Integer
            For i As Integer = 0 To m_Heaters.Count - 1
                If m_Heaters(i).Handle.Equals(h) Then
                    Return i
                End If
            Next
            Return -1
        End Function

        ''' <summary>
        ''' Linear search where the first match wins, as for heaters.
        ''' </summary>
        Private Function CoolerIndexFromHandle(ByVal h As Handle) As Integer
            For i As Integer = 0 To m_Coolers.Count - 1
                If m_Coolers(i).Handle.Equals(h) Then
                    Return i
                End If
            Next
            Return -1
        End Function

        Public Overrides Function CanRotate(ByVal axis As Vector3d) As Boolean
            ' Only rotation about a vertical axis is allowed, in either direction along Z.
            Return axis.IsParallelTo(Vector3d.ZAxis)
        End Function

        Protected Overrides Sub Rotate(ByVal e As Entity, ByVal angle As Double, ByVal axis As Vector3d, ByVal center As Point3d, ByVal doc As Autodesk.AutoCAD.ApplicationServices.Document)
            ' Each wall's start, end and centre points are rotated about the same axis and centre,
            ' so the wall geometry follows the block.
            For i As Integer = 0 To WallCount - 1
                m_Walls(i).SetValue("StartPoint", m_Walls(i).StartPoint.TransformBy(Matrix3d.Rotation(angle, axis, center)))
                m_Walls(i).SetValue("EndPoint", m_Walls(i).EndPoint.TransformBy(Matrix3d.Rotation(angle, axis, center)))
                m_Walls(i).SetValue("Center", m_Walls(i).Center.TransformBy(Matrix3d.Rotation(angle, axis, center)))
            Next
        End Sub

        Public Overrides Function CanMirror(ByVal plane As Plane) As Boolean
            ' Mirrors the position and refuses when it would move off its level. For example, a
            ' horizontal mirror plane moves a point at z 3000 vertically, so the result is False,
            ' while a point on the plane does not move and gives True.
            Dim p As Point3d = Position.TransformBy(Matrix3d.Mirroring(plane))
            Dim v As Vector3d = p.GetVectorTo(Position)
            If v.Length <> 0 AndAlso Not v.IsPerpendicularTo(Vector3d.ZAxis) Then
                Return False
            End If
            Return True
        End Function

        Protected Overrides Sub Mirror(ByVal e As Entity, ByVal plane As Plane, ByVal doc As Autodesk.AutoCAD.ApplicationServices.Document)
        End Sub

        Public Overrides Function CanDisplace(ByVal v As Vector3d) As Boolean
            ' Allows only moves within 0.001 radians of perpendicular to Z, that is horizontal
            ' moves.
            Return Math.Abs(v.GetAngleTo(Vector3d.ZAxis) - Math.PI / 2) < 0.001
        End Function

        Protected Overrides Sub Displace(ByVal e As Entity, ByVal v As Vector3d, ByVal doc As Autodesk.AutoCAD.ApplicationServices.Document)
            ' Translates each wall's start, end and centre points by the same vector.
            For i As Integer = 0 To WallCount - 1
                m_Walls(i).SetValue("StartPoint", m_Walls(i).StartPoint.TransformBy(Matrix3d.Displacement(v)))
                m_Walls(i).SetValue("EndPoint", m_Walls(i).EndPoint.TransformBy(Matrix3d.Displacement(v)))
                m_Walls(i).SetValue("Center", m_Walls(i).Center.TransformBy(Matrix3d.Displacement(v)))
            Next
        End Sub

        Public Overrides Sub ApplyPlaceAndRotation(ByVal e As Entity, ByVal doc As Autodesk.AutoCAD.ApplicationServices.Document)
        End Sub

        Public Overrides Sub SetValue(ByVal name As String, ByVal value As Object)
            ' The base wrapper sees every name first; this override then copies recognised names
            ' into the typed fields.
            MyBase.SetValue(name, value)

            ' String.Equals is ordinal and case-sensitive, which Option Compare Text does not
            ' change, so names must match exactly. Unknown names only reach the base.
            If name.Equals("RoomName") Then
                m_RoomName = CType(value, String)
            End If

            If name.Equals("RoomNumber") Then
                m_RoomNumber = CType(value, String)
            End If

            If name.Equals("RoomType") Then
                ' CType to Integer rounds a Double and throws on incompatible values.
                m_RoomType = CType(value, Integer)
            End If

            If name.Equals("Temperature") Then
                m_Temperature = CType(value, Double)
            End If
            If name.Equals("OuterTemperature") Then
                m_OuterTemperature = CType(value, Double)
            End If
            If name.Equals("RoomHeight") Then
                m_RoomHeight = CType(value, Double)
            End If
            If name.Equals("TimeFactor") Then
                m_TimeFactor = CType(value, Integer)
            End If
            If name.Equals("OtherPower") Then
                m_OtherPower = CType(value, Double)
            End If
            If name.Equals("SunHeatingPower") Then
                m_SunHeatingPower = CType(value, Boolean)
            End If
            If name.Equals("SunHeatingPower_Value") Then
                m_SunHeatingPower_Value = CType(value, Double)
            End If
            If name.Equals("FloorU") Then
                m_FloorU = CType(value, Double)
            End If
            If name.Equals("FloorTemperature") Then
                ' Kept as text so that an empty value can mean "use OuterTemperature" in
                ' CalculatePower.
                m_FloorTemperature = CType(value, String)
            End If
            If name.Equals("FloorName") Then
                m_FloorName = CType(value, String)
            End If
            If name.Equals("RoofU") Then
                m_RoofU = CType(value, Double)
            End If
            If name.Equals("RoofTemperature") Then
                m_RoofTemperature = CType(value, String)
            End If
            If name.Equals("RoofName") Then
                m_RoofName = CType(value, String)
            End If

            If name.Equals("Filtration") Then
                m_Filtration = CType(value, Integer)
            End If
            If name.Equals("FiltrationValue") Then
                m_FiltrationValue = CType(value, Double)
            End If
            If name.Equals("FiltrationPerson") Then
                m_FiltrationPerson = CType(value, Integer)
            End If
            If name.Equals("Area") Then
                m_Area = CType(value, Double)
            End If
            If name.Equals("HeatingPower") Then
                m_HeatingPower = CType(value, Double)
            End If
            If name.Equals("HeatLoad") Then
                m_HeatLoad = CType(value, Integer)
            End If
            If name.Equals("CoolingTemp") Then
                ' CInt rounds fractional values to the nearest even integer at midpoints, for
                ' example 25.5 to 26.
                m_CoolingTemp = CInt(value)
            End If

            If name.Equals("Position") Then
                m_Position = CType(value, Point3d)
            End If
            If name.Equals("Rotation") Then
                m_Rotation = CType(value, Double)
            End If
            If name.Equals("Normal") Then
                m_Normal = CType(value, Vector3d)
            End If

            '****SUPPORT OF passing RoomType table values TO Room****
            If name.Equals("WWSourceFile") Then
                ' CStr turns Nothing into "", so clearing the source makes FromWWXml False.
                m_WWSourceFile = CStr(value)
            End If

            If name.Equals("WWSourceItemID") Then
                m_WWSourceItemID = CStr(value)
            End If

            If name.Equals("WWRoomType") Then
                m_WWRoomType = CStr(value)
            End If

            If name.Equals("WWArea") Then
                m_WWArea = CType(value, Double)
            End If

            If name.Equals("WWGrArea") Then
                m_WWGrArea = CType(value, Boolean)
            End If

        End Sub

        ''' <summary>
        ''' Overridable target of the list interface. The = comparisons follow Option Compare Text,
        ''' so names match regardless of case, for example "walls".
        ''' </summary>
        Protected Overridable Sub AddItem(ByVal name As String, ByVal item As Object)
            If name = "Walls" Then
                ' TryCast yields Nothing for an item of another type, and that Nothing is appended
                ' as is.
                m_Walls.Add(TryCast(item, Wall))
            End If

            '****SUPPORT OF passing RoomType table values TO Room****
            If name = "WEdges" Then
                m_WEdges.Add(TryCast(item, WEdge))
            End If

            If name = "Heaters" Then
                Dim hi As WeltaVex.Objects.HeaterItem = TryCast(item, WeltaVex.Objects.HeaterItem)
                ' Heaters with handle value 0 are skipped; added ones are renumbered to their list
                ' position, ignoring any stored index.
                If hi.Handle.Value <> 0 Then
                    hi.SetValue("Index", m_Heaters.Count)
                    m_Heaters.Add(hi)
                End If
            End If

            If name = "Coolers" Then
                Dim ci As WeltaVex.Objects.CoolerItem = TryCast(item, WeltaVex.Objects.CoolerItem)
                ' Coolers get the same zero-handle skip and renumbering.
                If ci.Handle.Value <> 0 Then
                    ci.SetValue("Index", m_Coolers.Count)
                    m_Coolers.Add(ci)
                End If
            End If
        End Sub

        ''' <summary>
        ''' Explicit interface implementation that forwards to the overridable AddItem, so
        ''' subclasses can extend list loading.
        ''' </summary>
        Private Sub AddItem1(ByVal name As String, ByVal item As Object) Implements IListBackDoorUpdateable.AddItem
            Me.AddItem(name, item)
        End Sub

        ''' <summary>
        ''' Empties the named list so that a following series of AddItem calls rebuilds it from
        ''' scratch.
        ''' </summary>
        Private Sub Clear(ByVal name As String) Implements IListBackDoorUpdateable.Clear
            If name = "Walls" Then
                m_Walls.Clear()
            End If

            '****SUPPORT OF passing RoomType table values TO Room****
            If name = "WEdges" Then
                m_WEdges.Clear()
            End If

            If name = "Heaters" Then
                m_Heaters.Clear()
            End If

            If name = "Coolers" Then
                m_Coolers.Clear()
            End If
        End Sub

    End Class

End Namespace
