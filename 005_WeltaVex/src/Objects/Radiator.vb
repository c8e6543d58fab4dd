' Models a radiator placed in the drawing: it keeps its dimensions, hydraulic values and
' connection layout, draws itself as a wireframe box with valve symbols, and links itself to a
' room. Values arrive through Init from a data set record and through SetValue by name, which
' Option Compare Text makes case-insensitive; the read-only properties then expose them.
' CreateBlockTableRecord draws the box and valves from Length, Width, Height and the two
' distances. For connection types 0 and 1, UpdateConnections puts connections 0 and 1 at the outer
' ends of the legs DrawValve draws. AddToRoom and OnErase keep the room's heater link and the
' stored room handle in step, and the shared RecalculateRadiatorPowers rescales each radiator's
' catalogue power to the project's forward and return temperatures.
Option Compare Text

Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.EditorInput
Imports WeltaVex.Database
Imports WeltaVex.Drawing
Imports WeltaVex.ProjectMan

Namespace Objects
    Partial Public Class Radiator
        Inherits Equipment

        Private m_Volume As Double
        Private m_HeatingPower As Double
        Private m_Pressure As Double
        ''' <summary>
        ''' For connection types 0 and 1 this is how far below the top the upper valve sits; for
        ''' type 2 it is the X offset of the first bottom connection, measured inward from the right
        ''' end.
        ''' </summary>
        Private m_Distance1 As Double
        ''' <summary>
        ''' For connection types 0 and 1 this is the height of the lower valve above the base; for
        ''' type 2 it is the X spacing between the two bottom connections.
        ''' </summary>
        Private m_Distance2 As Double
        Private m_Width As Double
        Private m_Height As Double
        Private m_Length As Double
        Private m_Valve1 As String
        Private m_Valve1Text As String
        Private m_PressureDrop1 As Double
        ''' <summary>
        ''' Chooses the upper valve's outgoing leg: True turns it downward (-Z), False keeps it
        ''' running outward along X. Edge2 does the same for the lower valve.
        ''' </summary>
        Private m_Edge1 As Boolean
        Private m_Valve2 As String
        Private m_Valve2Text As String
        Private m_PressureDrop2 As Double
        Private m_Flow1 As Double
        Private m_Flow2 As Double
        Private m_ValvePosition As String
        Private m_MainTypeId As String
        Private m_Edge2 As Boolean
        ''' <summary>
        ''' 0 and 1 put both valves on the side, with 1 moving the lower one to the left end; 2 puts
        ''' both connections under the base. Other values draw only the upper valve and move no
        ''' connection.
        ''' </summary>
        Private m_ConnectType As Integer
        ''' <summary>
        ''' Zero until AddToRoom or SetValue("Parent") sets it; OnErase uses a non-zero value to
        ''' find the room again.
        ''' </summary>
        Private m_Room As Handle
        Private m_TP1 As Double
        Private m_TP2 As Double
        Private d1 As Double
        Private d2 As Double
        Private d3 As Double

        Public Sub New()
        End Sub

        ''' <summary>
        ''' The wrapper cache reads a radiator back from the drawing through this constructor.
        ''' </summary>
        Public Sub New(ByVal h As Handle)
            MyBase.New(h)
        End Sub

        Public Overrides ReadOnly Property TableName() As String
            Get
                Return "Radiator"
            End Get
        End Property

        <WrapperProperty(Category:="Fizikai", Name:="Térfogat", Description:="Elem térfogat")>
        Public ReadOnly Property Volume As Double
            Get
                Return m_Volume
            End Get
        End Property
        <WrapperProperty(Category:="Fizikai", Name:="Hőszükséglet", Description:="Hőszükséglet")>
        Public ReadOnly Property HeatingPower As Double
            Get
                Return m_HeatingPower
            End Get
        End Property
        <WrapperProperty(Category:="Fizikai", Name:="Nyomás", Description:="Elem Nyomása")>
        Public ReadOnly Property Pressure As Double
            Get
                Return m_Pressure
            End Get
        End Property
        <WrapperProperty(Category:="Fizikai", Name:="Távolság 1", Description:="Távolság 1", Visible:=False)>
        Public ReadOnly Property Distance1 As Double
            Get
                Return m_Distance1
            End Get
        End Property
        <WrapperProperty(Category:="Fizikai", Name:="Távolság 2", Description:="Távolság 2")>
        Public ReadOnly Property Distance2 As Double
            Get
                Return m_Distance2
            End Get
        End Property
        <WrapperProperty(Category:="Fizikai", Name:="Szélesség", Description:="Elem szélessége")>
        Public ReadOnly Property Width As Double
            Get
                Return m_Width
            End Get
        End Property
        <WrapperProperty(Category:="Fizikai", Name:="Magasság", Description:="Elem magassága")>
        Public ReadOnly Property Height As Double
            Get
                Return m_Height
            End Get
        End Property
        <WrapperProperty(Category:="Fizikai", Name:="Hossz [mm]", Description:="Elem hossza")>
        Public ReadOnly Property Length As Double
            Get
                Return m_Length
            End Get
        End Property
        <WrapperProperty(Category:="Kapcsolatok", Name:="Kapcsolódás típusa", Description:="Kapcsolódás típusa", Domain:="ConnectType")>
        Public ReadOnly Property ConnectType As Integer
            Get
                Return m_ConnectType
            End Get
        End Property
        <WrapperProperty(Category:="Kapcsolatok", Name:="Szelep 1", Description:="Első szelep")>
        Public ReadOnly Property Valve1Text As String
            Get
                Return m_Valve1Text
            End Get
        End Property
        <WrapperProperty(Category:="Kapcsolatok", Name:="Szelep 2", Description:="Második szelep")>
        Public ReadOnly Property Valve2Text As String
            Get
                Return m_Valve2Text
            End Get
        End Property
        <WrapperProperty(Category:="Fizikai", Name:="Nyomásveszteség 1", Description:="Radiátorig elhasznált nyomás 1")>
        Public ReadOnly Property PressureDrop1 As Double
            Get
                Return m_PressureDrop1
            End Get
        End Property
        <WrapperProperty(Category:="Fizikai", Name:="Nyomásveszteség 2", Description:="Radiátorig elhasznált nyomás 2")>
        Public ReadOnly Property PressureDrop2 As Double
            Get
                Return m_PressureDrop2
            End Get
        End Property
        <WrapperProperty(Category:="Fizikai", Name:="Szelep Nyomásveszteség 1", Description:="Radiátorig elhasznált nyomás 1")>
        Public ReadOnly Property TP1() As Double
            Get
                Return m_TP1
            End Get
        End Property
        <WrapperProperty(Category:="Fizikai", Name:="Szelep Nyomásveszteség 2", Description:="Radiátorig elhasznált nyomás 2")>
        Public ReadOnly Property TP2() As Double
            Get
                Return m_TP2
            End Get
        End Property


        <WrapperProperty(Visible:=False)>
        Public Property Flow1 As Double
            Get
                Return m_Flow1
            End Get
            Set(value As Double)
                m_Flow1 = value
            End Set
        End Property
        <WrapperProperty(Visible:=False)>
        Public Property Flow2 As Double
            Get
                Return m_Flow2
            End Get
            Set(value As Double)
                m_Flow2 = value
            End Set
        End Property

        ''' <summary>
        ''' Worked out on each read rather than held in a field, e.g. Flow1 0.02 and Flow2 0.04 give
        ''' 0.03.
        ''' </summary>
        <WrapperProperty(Category:="Fizikai", Name:="Térfogatáram [l/s]", Description:="Sebesség a csőben", Store:=False)>
        Public ReadOnly Property Flow As Double
            Get
                Return (m_Flow1 + m_Flow2) / 2
            End Get
        End Property
        <WrapperProperty(Category:="Kapcsolatok", Name:="Szelep pozíció", Description:="Szelep pozíció")>
        Public ReadOnly Property ValvePosition As String
            Get
                Return m_ValvePosition
            End Get
        End Property

        <WrapperProperty(Visible:=False)>
        Public ReadOnly Property Parent As Handle
            Get
                Return m_Room
            End Get
        End Property
        <WrapperProperty(Visible:=False)>
        Public ReadOnly Property Valve1 As String
            Get
                Return m_Valve1
            End Get
        End Property
        <WrapperProperty(Visible:=False)>
        Public ReadOnly Property Valve2 As String
            Get
                Return m_Valve2
            End Get
        End Property
        <WrapperProperty(Visible:=False)>
        Public ReadOnly Property Edge1() As Boolean
            Get
                Return m_Edge1
            End Get
        End Property
        <WrapperProperty(Visible:=False)>
        Public ReadOnly Property Edge2() As Boolean
            Get
                Return m_Edge2
            End Get
        End Property
        <WrapperProperty(Visible:=False)>
        Public ReadOnly Property MainTypeId() As String
            Get
                Return m_MainTypeId
            End Get
        End Property

        Protected Overrides Sub AddToRoom(ByVal r As Room, ByVal doc As Autodesk.AutoCAD.ApplicationServices.Document)
            ' The base runs first, then the room records this radiator as its heater and is marked
            ' modified. Only after that is the handle kept, so OnErase can later find the same
            ' room.
            MyBase.AddToRoom(r, doc)
            r.SetHeater(Me)
            r.Modified(doc)
            m_Room = r.Handle
        End Sub

        Protected Overrides Function GetTypeName() As String
            Return m_MainTypeId
        End Function

        ''' <summary>
        ''' Keeps the radiator's own values, as the form, HCAD_JOINROOMRADIATOR and the
        ''' calculations set them and as they are read back from the drawing. Parent takes the
        ''' room handle's value; every other name goes on to Equipment.
        ''' </summary>
        Public Overrides Sub SetValue(ByVal name As String, ByVal value As Object)
            ' The base receives every name first, including the ones kept here. Names not listed
            ' below are ignored by this class. A value that CDbl, CInt, CBool or CLng cannot
            ' convert throws, and the field keeps its old value.
            MyBase.SetValue(name, value)
            Select Case name
                Case "Volume" : m_Volume = CDbl(value)
                Case "HeatingPower" : m_HeatingPower = CDbl(value)
                Case "Pressure" : m_Pressure = CDbl(value)
                Case "Distance1" : m_Distance1 = CDbl(value)
                Case "Distance2" : m_Distance2 = CDbl(value)
                Case "Width" : m_Width = CDbl(value)
                Case "Height" : m_Height = CDbl(value)
                Case "Length" : m_Length = CDbl(value)
                Case "ConnectType" : m_ConnectType = CInt(value)
                Case "Valve1" : m_Valve1 = CStr(value)
                Case "Valve2" : m_Valve2 = CStr(value)
                Case "Valve1Text" : m_Valve1Text = CStr(value)
                Case "Valve2Text" : m_Valve2Text = CStr(value)
                Case "Edge1" : m_Edge1 = CBool(value)
                Case "Edge2" : m_Edge2 = CBool(value)
                Case "PressureDrop1" : m_PressureDrop1 = CDbl(value)
                Case "PressureDrop2" : m_PressureDrop2 = CDbl(value)
                Case "Flow1" : m_Flow1 = CDbl(value)
                Case "Flow2" : m_Flow2 = CDbl(value)
                Case "TP1" : m_TP1 = CDbl(value)
                Case "TP2" : m_TP2 = CDbl(value)
                Case "ValvePosition" : m_ValvePosition = CStr(value)
                Case "MainTypeId" : m_MainTypeId = CStr(value)
                ' The room handle arrives as its numeric value and is rebuilt into a Handle.
                Case "Parent" : m_Room = New Handle(CLng(value))
            End Select
        End Sub

        Protected Overrides Sub Init(ByVal ds As Table.Index.IndexDataSet)
            MyBase.Init(ds)
            ' Only the eight dimension and rating fields are read from the current record; valves,
            ' flows and connection type keep whatever SetValue gave them. HeatingPower starts as
            ' the record's "power", the same field name RecalculateRadiatorPowers later scales.
            m_Volume = ds.Fields.FieldByName("volume").Value
            m_HeatingPower = ds.Fields.FieldByName("power").Value
            m_Pressure = ds.Fields.FieldByName("pressure").Value
            m_Distance1 = ds.Fields.FieldByName("distance1").Value
            m_Distance2 = ds.Fields.FieldByName("distance2").Value
            m_Width = ds.Fields.FieldByName("width").Value
            m_Height = ds.Fields.FieldByName("height").Value
            m_Length = ds.Fields.FieldByName("length").Value
        End Sub
        Private Sub AddLine(ByVal StartPoint As Point3d, ByVal endpoint As Point3d, ByVal btr As BlockTableRecord, ByVal doc As Autodesk.AutoCAD.ApplicationServices.Document)
            Dim l As New Line(StartPoint, endpoint)
            WrapperCache.Instance.AddToBlockTableRecord(doc, btr, l)
        End Sub
        Public Overrides Sub OnErase(ByVal doc As Autodesk.AutoCAD.ApplicationServices.Document)
            MyBase.OnErase(doc)
            ' A zero handle means the radiator was never attached, so no room is looked up.
            If Not m_Room.Value = 0 Then
                ' The retrieval and the room update are bracketed by StartCache and EndCache on
                ' the same document.
                WrapperCache.Instance.StartCache(doc)
                Dim r As Room = TryCast(WrapperCache.Instance.Retrieve(doc, m_Room, False), Room)
                If r IsNot Nothing Then
                    r.EraseHeater(Me, doc)
                End If
                WrapperCache.Instance.EndCache(doc)
            End If
        End Sub

        Protected Overrides Sub CreateBlockTableRecord(btr As Autodesk.AutoCAD.DatabaseServices.BlockTableRecord, doc As Autodesk.AutoCAD.ApplicationServices.Document)
            ' When IsDrawing is not True nothing is added to the record and no connection point is
            ' moved.
            If DrawingManager.Instance.IsDrawing() = True Then
            Else : Exit Sub
            End If
            ' The twelve lines are the box edges, four at the base, four at the top and four
            ' uprights. Length runs along X and width along Y, both centred on the origin, and Z
            ' runs from 0 to Height. For example, length 1000, width 60 and height 600 span X
            ' −500..500, Y −30..30, Z 0..600.
            AddLine(New Point3d(-(m_Length / 2), -(m_Width / 2), 0), New Point3d(m_Length / 2, -(m_Width / 2), 0), btr, doc)
            AddLine(New Point3d(-(m_Length / 2), m_Width / 2, 0), New Point3d(m_Length / 2, m_Width / 2, 0), btr, doc)
            AddLine(New Point3d(-(m_Length / 2), -(m_Width / 2), 0), New Point3d(-(m_Length / 2), m_Width / 2, 0), btr, doc)
            AddLine(New Point3d((m_Length / 2), -(m_Width / 2), 0), New Point3d(m_Length / 2, m_Width / 2, 0), btr, doc)
            AddLine(New Point3d(-(m_Length / 2), -(m_Width / 2), m_Height), New Point3d(m_Length / 2, -(m_Width / 2), m_Height), btr, doc)
            AddLine(New Point3d(-(m_Length / 2), m_Width / 2, m_Height), New Point3d(m_Length / 2, m_Width / 2, m_Height), btr, doc)
            AddLine(New Point3d(-(m_Length / 2), -(m_Width / 2), m_Height), New Point3d(-(m_Length / 2), m_Width / 2, m_Height), btr, doc)
            AddLine(New Point3d(m_Length / 2, -(m_Width / 2), m_Height), New Point3d(m_Length / 2, m_Width / 2, m_Height), btr, doc)
            AddLine(New Point3d(-(m_Length / 2), -(m_Width / 2), 0), New Point3d(-(m_Length / 2), -(m_Width / 2), m_Height), btr, doc)
            AddLine(New Point3d(-(m_Length / 2), m_Width / 2, 0), New Point3d(-(m_Length / 2), m_Width / 2, m_Height), btr, doc)
            AddLine(New Point3d(m_Length / 2, -(m_Width / 2), 0), New Point3d(m_Length / 2, -(m_Width / 2), m_Height), btr, doc)
            AddLine(New Point3d(m_Length / 2, m_Width / 2, 0), New Point3d(m_Length / 2, m_Width / 2, m_Height), btr, doc)
            ' The upper valve is drawn for every connection type.
            DrawValve(True, btr, doc)
            Select Case m_ConnectType
                Case 0, 1
                    DrawValve(False, btr, doc)
                Case 2
                    ' Each bottom connection gets a 50-unit stub straight down, and its connection
                    ' point sits at the stub's end facing −Z. For example, length 1000, Distance1
                    ' 50 and Distance2 500 put the stubs at X 450 and X −50, both ending at Z −50.
                    AddLine(New Point3d(m_Length / 2 - m_Distance1, 0, 0), New Point3d(m_Length / 2 - m_Distance1, 0, -50), btr, doc)
                    Me.Connection(0).SetValue("Point", New Point3d(m_Length / 2 - m_Distance1, 0, -50))
                    Me.Connection(0).SetValue("Vector", New Vector3d(0, 0, -1))
                    AddLine(New Point3d(m_Length / 2 - m_Distance1 - m_Distance2, 0, 0), New Point3d(m_Length / 2 - m_Distance1 - m_Distance2, 0, -50), btr, doc)
                    Me.Connection(1).SetValue("Point", New Point3d(m_Length / 2 - m_Distance1 - m_Distance2, 0, -50))
                    Me.Connection(1).SetValue("Vector", New Vector3d(0, 0, -1))
            End Select
        End Sub
        Public Shared Sub RecalculateRadiatorPowers(ByVal radiatorlist As List(Of PipeSystemReplacer))
            ' Any exception ends the whole pass and is passed on to the caller. Entries handled
            ' before it stay stored, and the rest are neither recalculated nor stored.
            Try
                For Each psr As PipeSystemReplacer In radiatorlist
                    ' Entries that are not radiators skip the calculation but are still stored
                    ' below.
                    If TypeOf psr.PipeSystem Is Radiator Then
                        Dim r As Radiator = CType(psr.PipeSystem, Radiator)

                        Dim power As Double
                        Dim radiatorPower As Double
                        ' If the catalogue has no matching type, the rated power is 0, so the
                        ' stored heating power becomes 0 instead of keeping its old value. A
                        ' failed lookup is passed on to the caller.
                        Try
                            Dim t As Table = DatabaseManager.Instance("radiator")
                            Dim index As Table.Index = t.GetIndex("typeid", "typeid")
                            ' The catalogue is filtered on the radiator's type name, and the first
                            ' matching record supplies the rated power.
                            index.SetFilter(r.TypeName)
                            If index.FilterDataSet.RecordCount > 0 Then
                                radiatorPower = index.FilterDataSet.Fields.FieldByName("power").Value
                            Else
                                radiatorPower = 0
                            End If
                        Catch ex As Exception
                            Throw
                        End Try


                        ' The project temperatures are read again for every radiator inside the
                        ' loop.
                        Dim fromTemp As Double = CDbl(ProjectManager.Instance.Project.GetProperty("HC_Forw"))
                        Dim toTemp As Double = CDbl(ProjectManager.Instance.Project.GetProperty("HC_Bacw"))

                        ' Scales the rated power by the ratio of two logarithmic mean temperature
                        ' differences, raised to 1.26. The first uses the project's forward and
                        ' return temperatures and the second the 90/70 pair, both against the room
                        ' temperature. For example, rated 1000, forward 70, return 55 and room 20
                        ' give 15/ln(50/35) ≈ 42.06 over 20/ln(70/50) ≈ 59.44, a ratio of 0.7075,
                        ' and 0.7075^1.26 ≈ 0.6466, so ≈ 646.6. Forward and return must differ and
                        ' lie on the same side of the room temperature for the logarithm to be
                        ' finite.
                        power = radiatorPower * ((((fromTemp - toTemp) / Math.Log((fromTemp - r.RoomTemperature) / (toTemp - r.RoomTemperature))) / (20 / (Math.Log((90 - r.RoomTemperature) / (70 - r.RoomTemperature)))))) ^ (1.26)
                        ' Math.Round with no mode rounds halves to even, so 646.6 becomes 647 but
                        ' 646.5 becomes 646.
                        r.SetValue("HeatingPower", Math.Round(power, 0))
                    End If
                    ' Every entry is stored whether or not it was recalculated.
                    psr.store()
                Next
            Catch ex As Exception
                Throw
            End Try
        End Sub
        ''' <summary>
        ''' Moves the two connection points to match the layout CreateBlockTableRecord and DrawValve
        ''' draw, without drawing anything itself. Only ConnectType values 0, 1 and 2 move a point.
        ''' </summary>
        Public Sub UpdateConnections()
            Dim point As Point3d
            Select Case ConnectType
                Case 0, 1
                    ' With the edge flag set, the point is the bottom of the leg that DrawValve
                    ' turns down by d1, facing −Z. Otherwise it is the end of the sideways leg,
                    ' 2·d1 beyond the right end, facing +X.
                    If Edge1 Then
                        point = New Point3d(m_Length / 2 + d1, 0, m_Height - m_Distance1 - d1)
                        Me.Connection(0).SetValue("Point", point)
                        Me.Connection(0).SetValue("Vector", New Vector3d(0, 0, -1))
                    Else
                        point = New Point3d(m_Length / 2 + 2 * d1, 0, m_Height - m_Distance1)
                        Me.Connection(0).SetValue("Point", point)
                        Me.Connection(0).SetValue("Vector", New Vector3d(1, 0, 0))
                    End If
                    ' Type 1 flips only the lower connection to the left end, so its X and its
                    ' direction change sign.
                    Dim mirror As Double = 1
                    If ConnectType = 1 Then mirror = -1
                    If Edge2 Then
                        ' The extra 10 matches the lower valve's longer first leg in DrawValve.
                        ' For example, with type 1 and Edge2 False the point lands at X −(Length/2
                        ' + 2·d1 + 10), at height Distance2.
                        point = New Point3d((m_Length / 2 + d1 + 10) * mirror, 0, m_Distance2 - d1)
                        Me.Connection(1).SetValue("Point", point)
                        Me.Connection(1).SetValue("Vector", New Vector3d(0, 0, -1))
                    Else
                        point = New Point3d((m_Length / 2 + 2 * d1 + 10) * mirror, 0, m_Distance2)
                        Me.Connection(1).SetValue("Point", point)
                        Me.Connection(1).SetValue("Vector", New Vector3d(mirror, 0, 0))
                    End If
                Case 2
                    ' Same X positions as the bottom stubs in CreateBlockTableRecord, placed d1
                    ' below the base and facing −Z.
                    Me.Connection(0).SetValue("Point", New Point3d(m_Length / 2 - m_Distance1, 0, -d1))
                    Me.Connection(0).SetValue("Vector", New Vector3d(0, 0, -1))
                    Me.Connection(1).SetValue("Point", New Point3d(m_Length / 2 - m_Distance1 - m_Distance2, 0, -d1))
                    Me.Connection(1).SetValue("Vector", New Vector3d(0, 0, -1))
            End Select
        End Sub

        ''' <summary>
        ''' The symbol begins with a short leg from the radiator end, followed by a cone drawn as
        ''' four lines from the leg's end to the rim of a circle, pointing back toward the radiator.
        ''' A second cone then follows the outgoing leg, either down or outward. Connection 0 uses
        ''' the top valve and connection 1 the bottom one.
        ''' </summary>
        Private Sub DrawValve(ByVal up As Boolean, ByVal btr As BlockTableRecord, ByVal doc As Autodesk.AutoCAD.ApplicationServices.Document)
            Dim c As Circle
            Dim edge As Boolean = Me.Edge1
            Dim cidx As Integer = 0
            Dim mirror As Double = 1
            Dim Start As Point3d
            Dim backward As Boolean = True
            ' The upper valve always starts at the right end, at height Height − Distance1.
            Start = New Point3d(m_Length / 2, 0, (m_Height - m_Distance1))
            If up = False Then
                edge = Me.Edge2
                cidx = 1
                ' Type 1 moves the lower valve to the left end and sets mirror to −1, which flips
                ' every X offset below.
                If Me.ConnectType = 1 Then
                    backward = False
                    Start = New Point3d(-(m_Length / 2), 0, m_Distance2)
                    mirror = -1
                Else
                    Start = New Point3d(m_Length / 2, 0, m_Distance2)
                End If
            End If
            Dim nextpoint As Point3d
            If up = False Then
                ' The lower valve's first leg is 10 longer than the upper one's.
                nextpoint = Start + (mirror * New Vector3d(d1 + 10, 0, 0))
            Else
                nextpoint = Start + (mirror * New Vector3d(d1, 0, 0))
            End If
            AddLine(Start, nextpoint, btr, doc)
            ' The first cone points back toward the radiator: its circle lies d2 back along X with
            ' radius d3, in the plane facing X.
            c = New Circle(nextpoint - (mirror * New Vector3d(d2, 0, 0)), Vector3d.XAxis, d3)
            WrapperCache.Instance.AddToBlockTableRecord(doc, btr, c)
            AddLine(nextpoint, nextpoint - (mirror * New Vector3d(d2, d3, 0)), btr, doc)
            AddLine(nextpoint, nextpoint - (mirror * New Vector3d(d2, -d3, 0)), btr, doc)
            AddLine(nextpoint, nextpoint - (mirror * New Vector3d(d2, 0, d3)), btr, doc)
            AddLine(nextpoint, nextpoint - (mirror * New Vector3d(d2, 0, -d3)), btr, doc)
            ' Only the upper valve gets an extra stem rising d2 above the leg's end, capped by a
            ' horizontal circle of radius d3.
            If up Then
                AddLine(nextpoint, nextpoint + New Vector3d(0, 0, d2), btr, doc)
                Dim c1 As Circle = New Circle(nextpoint + New Vector3d(0, 0, d2), Vector3d.ZAxis, d3)
                WrapperCache.Instance.AddToBlockTableRecord(doc, btr, c1)
            End If
            ' With the edge flag set, the outgoing leg drops d1 and the second cone opens downward
            ' around −Z. Otherwise the leg continues d1 further along X and the cone opens
            ' outward.
            If edge Then
                Dim valvestart As Point3d = nextpoint - New Vector3d(0, 0, d1)
                AddLine(nextpoint, valvestart, btr, doc)
                Dim c1 As Circle = New Circle(nextpoint - New Vector3d(0, 0, d2), Vector3d.ZAxis, d3)
                WrapperCache.Instance.AddToBlockTableRecord(doc, btr, c1)
                AddLine(nextpoint, nextpoint - New Vector3d(d3, 0, d2), btr, doc)
                AddLine(nextpoint, nextpoint - New Vector3d(-d3, 0, d2), btr, doc)
                AddLine(nextpoint, nextpoint - New Vector3d(0, d3, d2), btr, doc)
                AddLine(nextpoint, nextpoint - New Vector3d(0, -d3, d2), btr, doc)
            Else
                Dim valvestart As Point3d = nextpoint + ((mirror * New Vector3d(d1, 0, 0)))
                AddLine(nextpoint, valvestart, btr, doc)
                c = New Circle(nextpoint + (mirror * New Vector3d(d2, 0, 0)), Vector3d.XAxis, d3)
                WrapperCache.Instance.AddToBlockTableRecord(doc, btr, c)
                AddLine(nextpoint, nextpoint + (mirror * New Vector3d(d2, d3, 0)), btr, doc)
                AddLine(nextpoint, nextpoint + (mirror * New Vector3d(d2, -d3, 0)), btr, doc)
                AddLine(nextpoint, nextpoint + (mirror * New Vector3d(d2, 0, d3)), btr, doc)
                AddLine(nextpoint, nextpoint + (mirror * New Vector3d(d2, 0, -d3)), btr, doc)
            End If
        End Sub
    End Class
End Namespace
