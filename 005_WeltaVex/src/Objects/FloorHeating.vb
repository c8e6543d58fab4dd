' Models a floor or wall heating loop placed in a drawing. Values from a FloorHeatingForm, a block
' reference or stored records go through SetValue, which fills the fields that the read-only
' properties expose. UpdateHeatingPower turns area, pipe spacing, temperatures and the room
' temperature into pipe length and heating power. Flow derives water flow from that power, and
' PressureDropCalculation combines Flow, pipe length and the inner diameter from the "waterpipe"
' table, so power must be updated first. InitByJig builds the two connections and UpdateEdges
' copies the jig outline.
Imports WeltaVex.Drawing
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry

Namespace Objects
Public Class FloorHeating
    Inherits Equipment

#Region " Private members "
    ''' <summary>
    ''' Coefficients for CalculateHeatingPower_Wall, indexed (type, distance index, heating, k). k 0
    ''' is the multiplier and k 1 is the exponent applied to the log mean temperature difference.
    ''' Every dimension has length 2, so type and heating must be 0 or 1.
    ''' </summary>
    Public Shared hpcalc_m_e(,,,) As Double = { _
        {{{4.2887, 1.0805}, {4.6856, 1.0888}}, {{2.8666, 1.1449}, {4.3192, 1.0462}}}, _
        {{{4.6673, 1.0138}, {4.7194, 1.1308}}, {{3.4761, 1.0361}, {4.3317, 1.0323}}}}

    Private m_PipeDistance As Integer
    Private m_PlacingMode As Integer
    Private m_Area As Double
    Private m_SupplyTemp As Double
    Private m_ReturnTemp As Double
    Private m_ThermalFact As Double
    Private m_Diameter As String
    Private m_FixingMode As Integer
    Private m_FlooringType As Integer
    ''' <summary>
    ''' Protected so that derived classes can set results directly. UpdateHeatingPower writes these
    ''' without going through SetValue.
    ''' </summary>
    Protected m_PipeLength As Double
    Private m_Velocity As Double
    Private m_PressureDrop As Double
    Protected m_HeatingPower As Double
    Protected m_HeatingPowerPerArea As Double
    Private m_Pressure As Double
    Private m_ZoneType As Integer
    Private m_Valve As Double = 0.0
    Private m_CirclePower As Double = 0.0
    Private m_CircleFlow As Double = 0.0
    ''' <summary>
    ''' Outline edges, filled by UpdateEdges or AddItem("Edges") and read through EdgeCount and the
    ''' default Edges property.
    ''' </summary>
    Protected m_Edges As New List(Of Edge)
#End Region

#Region " Constructors "
    Public Sub New()
        MyBase.New()
    End Sub

    Public Sub New(ByVal h As Handle)
        MyBase.New(h)
    End Sub
#End Region

#Region " Public methods "
    ''' <summary>
    ''' Returns 1000·area/pipedist, rounded to a whole number with banker's rounding. For example,
    ''' area 20 and pipedist 150 give 133.33, which becomes 133. With area in m² and spacing in mm,
    ''' the result is in metres. A pipedist of 0 gives Infinity instead of throwing.
    ''' </summary>
    Public Shared Function CalculatePipeLength(ByVal area As Double, ByVal pipedist As Double, Optional ByVal panelType As Integer = 0) As Double
        Return Math.Round(1000 * area / pipedist)
    End Function

    ''' <summary>
    ''' Heating power of a floor loop: area times a specific power built from covering, spacing,
    ''' cover and diameter factors, times the log mean temperature difference, scaled by the factor
    ''' looked up for fixingmode and rounded.
    ''' </summary>
    Public Shared Function Calculate(ByVal area As Double, ByVal pipedist As Double, ByVal thermalfact As Double,
                                     ByVal diameter As Double, ByVal supplytemp As Double, ByVal returntemp As Double,
                                     ByVal roomtemp As Double, ByVal fixingmode As Integer) As Double
        Dim coveringFactor, diameterFactor, spacingFactor, coverFactor, systemFactor, logTempDiff, fixingFactor, specificPower, diameterExponent As Double
        ' The spacing exponent is 0 at a pipedist of 75, so the spacing factor drops to 1 there.
        ' At 150 it is -1, which divides by the spacing factor.
        Dim spacingExponent As Double = 1 - pipedist / 75
        Dim coverExponent As Double = -2
        ' The diameter exponent is 0 for diameter 20, so diameterFactor counts only when the
        ' diameter differs from 20. Diameter 16 gives 250·(0.016−0.02) = −1.
        diameterExponent = 250 * (diameter / 1000 - 0.02)
        coveringFactor = 0.1375925 / (0.1300925 + thermalfact)
        spacingFactor = 2 * thermalfact * thermalfact - 0.94 * thermalfact + 1.23
        coverFactor = 0.6 * thermalfact * thermalfact - 0.25 * thermalfact + 1.0513
        diameterFactor = 0.1 * thermalfact * thermalfact - 0.12 * thermalfact + 1.046
        ' Example with thermalfact 1, pipedist 75 and diameter 20: coveringFactor =
        ' 0.1375925/1.1300925 ≈ 0.1218 and coverFactor = 1.4013. The product is 0.1218/1.4013² ≈
        ' 0.062.
        Dim factorProduct As Double = coveringFactor * spacingFactor ^ spacingExponent * coverFactor ^ coverExponent * diameterFactor ^ diameterExponent
        systemFactor = 1 / (0.14925373134328357 + factorProduct * 0.0133)
        ' Log mean temperature difference. Supply 40, return 30 and room 20 give 10/ln(20/10) ≈
        ' 14.43. Equal supply and return temperatures give 0/0 = NaN.
        logTempDiff = (supplytemp - returntemp) / Math.Log((supplytemp - roomtemp) / (returntemp - roomtemp))
        specificPower = factorProduct * systemFactor * logTempDiff
        ' Converts the fixing mode id to its numeric value through the "fixingmode" domain table.
        fixingFactor = CDbl(FormSupport.GetValueOfDomainObj("fixingmode", fixingmode, "id", "value"))
        Return Math.Round(area * specificPower * fixingFactor)
    End Function

    ''' <summary>
    ''' Wall loop power. The surface coefficient comes from hpcalc_m_e, and a covering resistance
    ''' for thickness and thermalfact is added. ot, r and tempp return the log temperature
    ''' difference, total resistance and surface coefficient. Any exception, such as an out-of-range
    ''' table index, yields 0. Those outputs may already be partly set when that happens.
    ''' </summary>
    Public Shared Function CalculateHeatingPower_Wall(ByVal pipedistance As Integer, ByVal heating As Integer, ByVal type As Integer,
                                                      ByVal area As Double, ByVal thermalfact As Double, ByVal thickness As Integer,
                                                      ByVal supplytemp As Double, ByVal returntemp As Double, ByVal roomtemp As Double,
                                                      Optional ByRef ot As Double = 0, Optional ByRef r As Double = 0,
                                                      Optional ByRef tempp As Double = 0) As Double
        Dim result As Double
        Try
            ' Taken as an absolute value, so the sign of the difference does not matter. Double
            ' division by zero does not throw, so NaN or Infinity can pass through.
            Dim logTempDiff As Double = Math.Abs((supplytemp - returntemp) / Math.Log((supplytemp - roomtemp) / (returntemp - roomtemp)))
            ot = logTempDiff
            Dim distanceIndex As Integer = 0
            ' Only a spacing of exactly 100 selects the second table row; every other spacing uses
            ' row 0.
            If pipedistance = 100 Then
                distanceIndex = 1
            End If
            Dim resistance As Double
            ' Multiplier times logTempDiff raised to the exponent. For example, type 0, spacing
            ' 100 and heating 0 read the pair {2.8666, 1.1449}.
            Dim surfaceCoeff As Double = hpcalc_m_e(type, distanceIndex, heating, 0) * logTempDiff ^ hpcalc_m_e(type, distanceIndex, heating, 1)
            tempp = surfaceCoeff
            resistance = logTempDiff / surfaceCoeff
            ' VB's / is floating-point, so a thickness of 25 becomes 0.025 before it is divided by
            ' the conductivity.
            resistance += thickness / 1000 / thermalfact
            r = resistance
            result = area * logTempDiff / resistance
        Catch ex As Exception
            result = 0
        End Try
        Return result
    End Function

    ''' <summary>
    ''' Takes the identity and placement from an inserted block. The position, normal and rotation
    ''' go through SetValue, so the base class also records them.
    ''' </summary>
    Public Sub SetBlock(ByVal br As BlockReference)
        Me.m_Handle = br.Handle
        Me.SetValue("Position", br.Position)
        Me.SetValue("Normal", br.Normal)
        Me.SetValue("Rotation", br.Rotation)
    End Sub

    ''' <summary>
    ''' Copies every form input through SetValue. Family and TypeId are not matched in this class's
    ''' SetValue, so only MyBase.SetValue handles them.
    ''' </summary>
    Public Sub InitializeByForm(ByVal form As FloorHeatingForm)
        Me.SetValue("PipeDistance", form.PipeDistance)
        Me.SetValue("PlacingMode", form.PlacingMode)
        Me.SetValue("Area", form.Area)
        Me.SetValue("SupplyTemp", form.SupplyTemp)
        Me.SetValue("ReturnTemp", form.ReturnTemp)
        Me.SetValue("Family", form.Family)
        Me.SetValue("Diameter", form.Diameter)
        Me.SetValue("TypeId", form.TypeId)
        Me.SetValue("FixingMode", form.FixingMode)
        Me.SetValue("ThermalFact", form.ThermalFactor)
        Me.SetValue("ZoneType", form.ZoneType)
    End Sub

    ''' <summary>
    ''' Creates connection 0 (system 6) at the jig's left point and connection 1 (system 7) at the
    ''' right point. Both share the jig's vector and this loop's diameter.
    ''' </summary>
    Public Sub InitByJig(ByVal j As EdgeJig)
        ' Read before the connection list is cleared. It returns -1 when the family/diameter pair
        ' has no "waterpipe" record.
        Dim connectivity As Integer = Me.GetConnectivity()
        Me.Clear("Connection")

        Dim supplyConn As New EquipmentConnection(Me, 0)
        supplyConn.SetValue("System", 6)
        supplyConn.SetValue("ConnectionType", connectivity)
        supplyConn.SetValue("Diameter", Me.Diameter)
        supplyConn.SetValue("Point", j.LeftConnPoint)
        supplyConn.SetValue("Vector", j.ConnVector)
        supplyConn.SetValue("IsEndPoint", False)
        supplyConn.SetValue("IsPublicConnection", False)
        Me.AddItem("Connection", supplyConn)

        Dim returnConn As New EquipmentConnection(Me, 1)
        returnConn.SetValue("System", 7)
        returnConn.SetValue("ConnectionType", connectivity)
        returnConn.SetValue("Diameter", Me.Diameter)
        returnConn.SetValue("Point", j.RightConnPoint)
        returnConn.SetValue("Vector", j.ConnVector)
        returnConn.SetValue("IsEndPoint", False)
        returnConn.SetValue("IsPublicConnection", False)
        Me.AddItem("Connection", returnConn)
    End Sub

    ''' <summary>
    ''' Appends one Edge per jig edge, numbered from 0, with the arc data copied field by field.
    ''' m_Edges is not cleared first, so existing edges stay ahead of the new ones.
    ''' </summary>
    Public Sub UpdateEdges(ByVal form As FloorHeatingForm, ByVal jig As EdgeJig)
        Dim edgeData As EdgeJig.EdgeStr
        Dim newEdge As Edge
        For i As Integer = 0 To jig.EdgeCount - 1
            newEdge = New Edge(Me, i)
            edgeData = jig(i)
            newEdge.SetValue("Arc", edgeData.Arc)
            newEdge.SetValue("StartPoint", edgeData.StartPoint)
            newEdge.SetValue("EndPoint", edgeData.EndPoint)
            newEdge.SetValue("StartAngle", edgeData.StartAngle)
            newEdge.SetValue("EndAngle", edgeData.EndAngle)
            newEdge.SetValue("Center", edgeData.Center)
            newEdge.SetValue("Radius", edgeData.Radius)
            Me.m_Edges.Add(newEdge)
        Next
    End Sub

    ''' <summary>
    ''' Stores the pipe pressure drop for the current Flow. If the inner-diameter lookup or the
    ''' calculation throws, a message box shows the error and PressureDrop keeps its old value.
    ''' </summary>
    Public Overridable Sub PressureDropCalculation()
        Dim pressureDrop As Double = 0
        Try
            ' Fluid properties are taken at the mean of supply and return. For example, 40 and 30
            ' use 35.
            Dim tempTable As New TemperatureTable((Me.SupplyTemp + Me.ReturnTemp) / 2)
            ' PipeLength is multiplied by 1000, so 133 is passed as 133000.
            pressureDrop = Calculations.PipePressureCalc(Me.Flow, Me.GetInnerDiameter(Me.Family, Me.Diameter), Me.PipeLength * 1000, tempTable)
            Me.SetValue("PressureDrop", pressureDrop)
        Catch ex As Exception
            System.Windows.Forms.MessageBox.Show(ex.Message, "WeltaVex", System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Hand)
        End Try
    End Sub

    ''' <summary>
    ''' Pipe length is always recomputed. Heating power and power per area change only when the room
    ''' resolves; otherwise they keep their old values. An Area of 0 gives a per-area value of 0.
    ''' </summary>
    Public Overridable Sub UpdateHeatingPower()
        ' Converts the PipeDistance id to its spacing value through the "pipedistance" domain
        ' table.
        Dim pipeDist As Double = CDbl(FormSupport.GetValueOfDomainObj("pipedistance", Me.PipeDistance, "id", "value"))
        Me.m_PipeLength = CalculatePipeLength(Me.Area, pipeDist)
        ' The room comes from the wrapper cache for the active document. If it is missing or is
        ' not a Room, power is left unchanged.
        Dim heatedRoom As Room = TryCast(WrapperCache.Instance.Retrieve(DrawingManager.Instance.Document, Me.Room, False), Room)
        If heatedRoom IsNot Nothing Then
            Me.m_HeatingPower = Calculate(Me.Area, pipeDist, Me.ThermalFact, DrawingManager.GetDiameterNum(Me.Diameter), Me.SupplyTemp, Me.ReturnTemp, heatedRoom.Temperature, Me.FixingMode)
            ' For example, a power of 1500 over an area of 12 gives 125.00.
            Me.m_HeatingPowerPerArea = If(Me.Area <> 0, Math.Round(Me.HeatingPower / Me.Area, 2), 0.0)
        End If
    End Sub
#End Region

#Region " Private methods "
    ''' <summary>
    ''' Returns the inner diameter of the first "waterpipe" record matching family and diameter,
    ''' converted by GetDiameterNum. It throws when the table is missing or no record matches.
    ''' </summary>
    Protected Function GetInnerDiameter(ByVal f As Integer, ByVal d As String, Optional ByVal tableName As String = "waterpipe") As Double
        Dim ret As Double
        Dim tbl As WeltaVex.Database.Table = WeltaVex.Database.DatabaseManager.Instance(tableName)
        If tbl IsNot Nothing Then
            Dim idx As WeltaVex.Database.Table.Index
            idx = tbl.GetIndex("family_diameter", New String() {"family", "diameter"})
            idx.SetFilter(New Object() {f, d})
            If idx.FilterDataSet.RecordCount > 0 Then
                idx.FilterDataSet.First()
                While Not idx.FilterDataSet.Eof()
                    Return DrawingManager.GetDiameterNum(CStr(idx.FilterDataSet.Fields.FieldByName("innerdiameter").Value))
                End While
            Else
                Throw New Exception("A csőhöz tartozó értékek nem találhatók!")
            End If
        Else
            Throw New Exception("PipeGraph tábla nem található")
        End If
        Return ret
    End Function

    ''' <summary>
    ''' Returns connectivity1 from the first matching "waterpipe" record if it is not Nothing,
    ''' otherwise connectivity0. It returns -1 when neither is set or no record matches.
    ''' </summary>
    Private Function GetConnectivity() As Integer
        Dim idx As WeltaVex.Database.Table.Index
        Dim tbl As WeltaVex.Database.Table = WeltaVex.Database.DatabaseManager.Instance("waterpipe")
        idx = tbl.GetIndex("family_diameter", New String() {"family", "diameter"})
        idx.SetFilter(New Object() {Me.Family, Me.Diameter})
        If idx.FilterDataSet.RecordCount > 0 Then
            idx.FilterDataSet.First()
            If idx.FilterDataSet.Fields.FieldByName("connectivity1").Value IsNot Nothing Then
                Return CInt(idx.FilterDataSet.Fields.FieldByName("connectivity1").Value)
            End If
            If idx.FilterDataSet.Fields.FieldByName("connectivity0").Value IsNot Nothing Then
                Return CInt(idx.FilterDataSet.Fields.FieldByName("connectivity0").Value)
            End If
        End If
        Return -1
    End Function
#End Region

#Region " Public properties "
    ''' <summary>
    ''' Looks up the spacing value for PipeDistance in the "pipedistance" table, returning 0 when
    ''' the field value is Nothing.
    ''' </summary>
    Public Overridable ReadOnly Property Distance() As Double
        Get
            Dim idx As WeltaVex.Database.Table.Index
            Dim fieldValue As Object
            Dim tbl As WeltaVex.Database.Table = WeltaVex.Database.DatabaseManager.Instance("pipedistance")
            idx = tbl.GetIndex("id", "id")
            idx.SetFilter(Me.PipeDistance)
            fieldValue = idx.FilterDataSet.Fields.FieldByName("value").Value
            If fieldValue IsNot Nothing Then
                Return CDbl(fieldValue)
            End If
            Return 0
        End Get
    End Property

    Public ReadOnly Property ZoneType() As Integer
        Get
            Return Me.m_ZoneType
        End Get
    End Property

    <WrapperProperty("", "", "", True, "", True, _
        Category:="Kapcsolatok", _
        Name:="Szelep pozíció", _
        Description:="Szelep pozíció")> Public ReadOnly Property ValvePosition() As Double
        Get
            Return Me.m_Valve
        End Get
    End Property

    <WrapperProperty("", "", "", True, "", True, _
        Category:="Fizikai", _
        Name:="Távolság", _
        Description:="Távolság", _
        Domain:="PipeDistance")> Public ReadOnly Property PipeDistance() As Integer
        Get
            Return Me.m_PipeDistance
        End Get
    End Property

    <WrapperProperty("", "", "", True, "", True, _
        Category:="Fizikai", _
        Name:="Lehelyezési mód", _
        Description:="Lehelyezési mód", _
        Domain:="PlacingMode")> Public Overridable ReadOnly Property PlacingMode() As Integer
        Get
            Return Me.m_PlacingMode
        End Get
    End Property

    <WrapperProperty("", "", "", True, "", True, _
        Category:="Fizikai", _
        Name:="Terület", _
        Description:="Terület")> Public ReadOnly Property Area() As Double
        Get
            Return Me.m_Area
        End Get
    End Property

    <WrapperProperty("", "", "", True, "", True, _
        Category:="Fizikai", _
        Name:="Előremenő víz hőmérséklete", _
        Description:="Előremenő víz hőmérséklete")> Public ReadOnly Property SupplyTemp() As Double
        Get
            Return Me.m_SupplyTemp
        End Get
    End Property

    <WrapperProperty("", "", "", True, "", True, _
        Category:="Fizikai", _
        Name:="Visszatérő víz hőmérséklete", _
        Description:="Visszatérő víz hőmérséklete")> Public ReadOnly Property ReturnTemp() As Double
        Get
            Return Me.m_ReturnTemp
        End Get
    End Property

    <WrapperProperty("", "", "", True, "", True, _
        Category:="Fizikai", _
        Name:="Burkolat hővezetési tényező", _
        Description:="Burkolat hővezetési tényező")> Public Overridable ReadOnly Property ThermalFact() As Double
        Get
            Return Me.m_ThermalFact
        End Get
    End Property

    <WrapperProperty("", "", "", True, "", True, _
        Category:="Kereskedelmi adatok", _
        Name:="Átmérő [mm]", _
        Description:="Elem átmérője")> Public ReadOnly Property Diameter() As String
        Get
            Return Me.m_Diameter
        End Get
    End Property

    <WrapperProperty("", "", "", True, "", True, _
        Category:="Kereskedelmi adatok", _
        Name:="Rögzítési mód", _
        Description:="Rögzítési mód", _
        Domain:="FixingMode")> Public Overridable ReadOnly Property FixingMode() As Integer
        Get
            Return Me.m_FixingMode
        End Get
    End Property

    <WrapperProperty("", "", "", True, "", True, _
        Category:="Fizikai", _
        Name:="Burkolat típusa", _
        Description:="Burkolat típusa")> Public ReadOnly Property FlooringType() As Integer
        Get
            Return Me.m_FlooringType
        End Get
    End Property

    <WrapperProperty("", "", "", True, "", True, _
        Category:="Kereskedelmi adatok", _
        Name:="Cső hossza", _
        Description:="Cső hossza")> Public ReadOnly Property PipeLength() As Double
        Get
            Return Me.m_PipeLength
        End Get
    End Property

    <WrapperProperty("", "", "", True, "", True, _
        Category:="Fizikai", _
        Name:="Hőszükséglet", _
        Description:="Hőszükséglet")> Public ReadOnly Property HeatingPower() As Double
        Get
            Return Me.m_HeatingPower
        End Get
    End Property

    <WrapperProperty("", "", "", True, "", True, _
        Category:="Fizikai", _
        Name:="Fűtési teljesítmény/terület", _
        Description:="Fűtési teljesítmény/terület")> Public ReadOnly Property HeatingPowerPerArea() As Double
        Get
            Return Me.m_HeatingPowerPerArea
        End Get
    End Property

    <WrapperProperty("", "", "", True, "", True, _
        Category:="Fizikai", _
        Name:="Nyomás", _
        Description:="Elem Nyomása")> Public Overridable ReadOnly Property Pressure() As Double
        Get
            Return Me.m_Pressure
        End Get
    End Property

    <WrapperProperty("", "", "", True, "", True, _
        Category:="Fizikai", _
        Name:="Térfogatáram [l/s]", _
        Description:="Sebesség a csőben")> Public ReadOnly Property Velocity() As Double
        Get
            ' Returns Flow, recomputed on every read.
            Return Me.Flow
        End Get
    End Property

    <WrapperProperty("", "", "", True, "", True, _
        Category:="Fizikai", _
        Name:="Nyomásesés", _
        Description:="Nyomásesés")> Public ReadOnly Property PressureDrop() As Double
        Get
            Return Me.m_PressureDrop
        End Get
    End Property

    <WrapperProperty("", "", "", True, "", True)> Public Overridable ReadOnly Property CirclePower() As Double
        Get
            Return Me.m_CirclePower
        End Get
    End Property

    <WrapperProperty("", "", "", True, "", True)> Public Overridable ReadOnly Property CircleFlow() As Double
        Get
            Return Me.m_CircleFlow
        End Get
    End Property

    Public ReadOnly Property EdgeCount() As Integer
        Get
            Return Me.m_Edges.Count
        End Get
    End Property

    ''' <summary>
    ''' Volume flow from heating power: power·1000/(specific heat·ΔT·density). Density and specific
    ''' heat come from the temperature table at the mean water temperature. A supply equal to the
    ''' return gives a zero divisor, which yields Infinity or NaN rather than an exception.
    ''' </summary>
    Public Overridable ReadOnly Property Flow() As Double
        Get
            Dim specificHeat, density As Double
            Dim tempTable As New TemperatureTable((Me.SupplyTemp + Me.ReturnTemp) / 2)
            density = tempTable.Suruseg
            specificHeat = tempTable.Fajho
            Return Me.HeatingPower * 1000 / (specificHeat * (Me.SupplyTemp - Me.ReturnTemp) * density)
        End Get
    End Property

    ''' <summary>
    ''' Index into m_Edges. WrapperObjectList ties it to EdgeCount, and an index outside 0 to
    ''' EdgeCount−1 throws.
    ''' </summary>
    <WrapperObjectList("EdgeCount")>
    Default Public ReadOnly Property Edges(ByVal idx As Integer) As Edge
        Get
            Return Me.m_Edges(idx)
        End Get
    End Property
#End Region

#Region " Protected methods "
    ''' <summary>
    ''' After the base placement, registers this loop as the room's heater and marks the room as
    ''' modified in the document.
    ''' </summary>
    Protected Overrides Sub AddToRoom(ByVal r As Room, ByVal doc As Autodesk.AutoCAD.ApplicationServices.Document)
        MyBase.AddToRoom(r, doc)
        r.SetHeater(Me)
        r.Modified(doc)
    End Sub

    ''' <summary>
    ''' Allows rotation only about axes parallel to Z, keeping the loop horizontal.
    ''' </summary>
    Public Overrides Function CanRotate(ByVal axis As Vector3d) As Boolean
        Return axis.IsParallelTo(Vector3d.ZAxis)
    End Function

    ''' <summary>
    ''' Allows a mirror only if Position stays at its height. A vertical plane moves the point
    ''' sideways and passes. The XY plane with Position at z=3 gives a shift of (0,0,6), parallel to
    ''' Z, so it fails.
    ''' </summary>
    Public Overrides Function CanMirror(ByVal plane As Plane) As Boolean
        Dim mirrored As Point3d = Me.Position.TransformBy(Matrix3d.Mirroring(plane))
        Dim shift As Vector3d = mirrored.GetVectorTo(Me.Position)
        If shift.Length <> 0 AndAlso Not shift.IsPerpendicularTo(Vector3d.ZAxis) Then
            Return False
        End If
        Return True
    End Function

    ''' <summary>
    ''' Compares the angle with exactly π/2, so any vector with even a tiny Z component is refused.
    ''' </summary>
    Public Overrides Function CanDisplace(ByVal v As Vector3d) As Boolean
        Return v.GetAngleTo(Vector3d.ZAxis) = Math.PI / 2
    End Function

    Protected Overrides Sub Init(ByVal ds As WeltaVex.Database.Table.Index.IndexDataSet)
        MyBase.Init(ds)
    End Sub

    ''' <summary>
    ''' The base class stores the value first. Each name is then tested case-sensitively and fills
    ''' at most one field here. "ValvePosition" fills m_Valve, and unmatched names reach only the
    ''' base.
    ''' </summary>
    Public Overrides Sub SetValue(ByVal name As String, ByVal value As Object)
        MyBase.SetValue(name, value)

        If name.Equals("PipeDistance") Then
            Me.m_PipeDistance = CInt(value)
        End If
        If name.Equals("PlacingMode") Then
            Me.m_PlacingMode = CInt(value)
        End If
        If name.Equals("Area") Then
            Me.m_Area = CDbl(value)
        End If
        If name.Equals("SupplyTemp") Then
            Me.m_SupplyTemp = CDbl(value)
        End If
        If name.Equals("ReturnTemp") Then
            Me.m_ReturnTemp = CDbl(value)
        End If
        If name.Equals("ThermalFact") Then
            Me.m_ThermalFact = CDbl(value)
        End If
        If name.Equals("Diameter") Then
            Me.m_Diameter = CStr(value)
        End If
        If name.Equals("FixingMode") Then
            Me.m_FixingMode = CInt(value)
        End If
        If name.Equals("FlooringType") Then
            Me.m_FlooringType = CInt(value)
        End If
        If name.Equals("PipeLength") Then
            Me.m_PipeLength = CDbl(value)
        End If
        If name.Equals("Velocity") Then
            Me.m_Velocity = CDbl(value)
        End If
        If name.Equals("PressureDrop") Then
            Me.m_PressureDrop = CDbl(value)
        End If
        If name.Equals("HeatingPower") Then
            Me.m_HeatingPower = CDbl(value)
        End If
        If name.Equals("HeatingPowerPerArea") Then
            Me.m_HeatingPowerPerArea = CDbl(value)
        End If
        If name.Equals("Pressure") Then
            Me.m_Pressure = CDbl(value)
        End If
        If name.Equals("ZoneType") Then
            Me.m_ZoneType = CInt(value)
        End If
        If name.Equals("ValvePosition") Then
            Me.m_Valve = CDbl(value)
        End If
        If name.Equals("CirclePower") Then
            Me.m_CirclePower = CDbl(value)
        End If
        If name.Equals("CircleFlow") Then
            Me.m_CircleFlow = CDbl(value)
        End If
    End Sub

    ''' <summary>
    ''' An "Edges" item that is not an Edge is added as Nothing.
    ''' </summary>
    Protected Overrides Sub AddItem(ByVal name As String, ByVal item As Object)
        MyBase.AddItem(name, item)

        If name.Equals("Edges") Then
            Me.m_Edges.Add(TryCast(item, Edge))
        End If
    End Sub

    ''' <summary>
    ''' Clearing "Edges" empties m_Edges after the base has cleared its own collection.
    ''' </summary>
    Protected Overrides Sub Clear(ByVal name As String)
        MyBase.Clear(name)

        If name.Equals("Edges") Then
            Me.m_Edges.Clear()
        End If
    End Sub
#End Region

End Class
End Namespace
