Option Compare Text

Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.GraphicsInterface
Imports WeltaVex.Objects
Imports WeltaVex.Database

Namespace Drawing
    Partial Public Class PipeJig
        Inherits DrawJig

        ''' <summary>
        ''' Editor used only by EndDraw's tee-and-elbow placement, to run a DirectionJig drag when
        ''' both sides of the crossed pipe would take the tee.
        ''' </summary>
        Private m_Editor As Editor
        ''' <summary>
        ''' Family, diameter and system start as the constructor arguments, but GetStartConnection
        ''' may overwrite them with the values of an existing connection; the supporters read them
        ''' when SetDrawStart creates the pipes, so the overwrite takes effect for the whole run.
        ''' </summary>
        Private m_Family As Integer
        Private m_Diameter As String
        Private m_System As Integer
        ''' <summary>
        ''' Elbow identifier handed to the supporters and read by EndDraw; an empty string is how
        ''' the code tells that no elbow is configured.
        ''' </summary>
        Private m_Elbow As String
        ''' <summary>
        ''' Tee identifier; EndDraw attempts inserting a tee into a pipe under the end point only
        ''' when this is not empty.
        ''' </summary>
        Private m_Tee As String
        Private m_IsFlexible As Boolean
        Private m_IsFixed As Boolean
        ''' <summary>
        ''' Written as the "gradient" value onto each pipe and arc the supporters create, always
        ''' before Initialize is called on it.
        ''' </summary>
        Private m_Gradient As Double = 0
        ''' <summary>
        ''' When set, the supporters build twins of their pieces shifted by the vector (m_DualX,
        ''' m_DualY, m_DualZ) and initialized with m_DualSystem instead of m_System.
        ''' </summary>
        Private m_DualDrawing As Boolean
        Private m_DualSystem As Integer
        Private m_DualX As Double
        Private m_DualY As Double
        Private m_DualZ As Double
        ''' <summary>
        ''' Only ElbowSupporter writes this, as the "FixingMode" value of the pipes it creates.
        ''' </summary>
        Private m_FixingMode As Integer
        ''' <summary>
        ''' Class name looked up under WeltaVex.Objects by reflection for every straight pipe and
        ''' arc the jig creates; FlexibleSupporter also reads bend radius multipliers from the
        ''' database table of the same name.
        ''' </summary>
        Private m_Table As String
        ''' <summary>
        ''' Strategy that owns the run being dragged; set by the constructor and possibly replaced
        ''' in GetStartConnection, so it must be final before SetEnd calls SetDrawStart on it.
        ''' </summary>
        Private m_Supporter As Supporter
        Private m_Mode As Mode
        ''' <summary>
        ''' Last point returned by the start-point prompt, compared against each new sample so that
        ''' an unmoved cursor reports NoChange and no redraw happens.
        ''' </summary>
        Private m_Point As Point3d
        ''' <summary>
        ''' Start point chosen in the first drag; GetStartConnection searches for connections here
        ''' and SetEnd hands it to the supporter.
        ''' </summary>
        Private m_StartPoint As Point3d


        ''' <summary>
        ''' Picks the layout strategy from the flags. Flexible runs get a FlexibleSupporter and
        ''' ignore the elbow; otherwise a requested double elbow is kept only when the elbow is at
        ''' most 45 degrees and its two connection types fit each other, so two copies can be joined
        ''' into one bend of at most 90 degrees; anything else falls back to a single-elbow
        ''' ElbowSupporter. Supporter constructors only store their arguments, so the fields
        ''' assigned after them are in place before any supporter reads them in SetDrawStart.
        ''' </summary>
        Public Sub New(ByVal editor As Editor, ByVal Family As Integer, ByVal Diameter As String, ByVal Sys As Integer, ByVal Table As String, ByVal isFlexible As Boolean, ByVal isFixed As Boolean, ByVal ElbowID As String, ByVal Tee As String, ByVal Grad As Double, ByVal isDouble As Boolean, ByVal DualDrawing As Boolean, ByVal DualSystem As Integer, ByVal DualX As Double, ByVal DualY As Double, ByVal DualZ As Double, ByVal FixingMode As Integer)
            m_Editor = editor
            m_Family = Family
            m_Diameter = Diameter
            m_System = Sys
            m_Table = Table
            m_DualDrawing = DualDrawing
            m_DualSystem = DualSystem
            m_DualX = DualX
            m_DualY = DualY
            m_DualZ = DualZ
            m_FixingMode = FixingMode
            If isFlexible Then
                m_Supporter = New FlexibleSupporter(Me, DualDrawing, New Vector3d(DualX, DualY, DualZ), DualSystem)
            Else
                If isDouble Then
                    Dim e As Elbow = New Elbow
                    e.Initialize(ElbowID)
                    ' Example: a 30 degree elbow whose ends fit keeps isDouble True and yields a
                    ' 60 degree double bend; a 60 degree elbow turns isDouble False and a plain
                    ' ElbowSupporter is used.
                    isDouble = e.Angle <= 45 AndAlso PipeSystemConnection.ConnectionTypeFits(e.Connectivity0, e.Connectivity1)
                End If
                If isDouble Then
                    m_Supporter = New DoubleElbowSupporter(Me, ElbowID, DualDrawing, New Vector3d(DualX, DualY, DualZ), DualSystem)
                Else
                    m_Supporter = New ElbowSupporter(Me, ElbowID, DualDrawing, New Vector3d(DualX, DualY, DualZ), DualSystem)
                End If
            End If
            m_Elbow = ElbowID
            m_IsFlexible = isFlexible
            m_IsFixed = isFixed
            m_Tee = Tee
            m_Gradient = Grad
        End Sub

        ''' <summary>
        ''' Switches Sampler into start-point mode; call this before the first drag.
        ''' </summary>
        Public Sub SetStart()
            m_Mode = Mode.StartPoint
        End Sub

        ''' <summary>
        ''' From here Sampler delegates to the supporter, which builds its temporary pieces from the
        ''' start connection c, or from the bare start point when c is Nothing.
        ''' </summary>
        Public Sub SetEnd(ByVal c As PipeSystemConnection)
            m_Mode = Mode.EndPoint
            If c Is Nothing Then
                m_StartPoint = m_StartPoint
            End If

            ' When c is set, SetDrawStart replaces the start point by c.Point, so the run starts
            ' exactly on the existing connection.
            m_Supporter.SetDrawStart(c, m_StartPoint)
        End Sub

        ''' <summary>
        ''' Returns whether the supporter joined the end of the run to something already in the
        ''' drawing; see Supporter.EndDraw.
        ''' </summary>
        Public Function EndDraw() As Boolean
            Return m_Supporter.EndDraw()
        End Function

        ''' <summary>
        ''' Mirrors the supporter's flag, which is True while the current cursor position gives no
        ''' drawable layout.
        ''' </summary>
        Public ReadOnly Property Invalid() As Boolean
            Get
                Return m_Supporter.Invalid
            End Get
        End Property

        Public ReadOnly Property Family() As Integer
            Get
                Return m_Family
            End Get
        End Property

        ''' <summary>
        ''' Read by ElbowSupporter when it creates its pipes.
        ''' </summary>
        Public ReadOnly Property FixingMode() As Integer
            Get
                Return m_FixingMode
            End Get
        End Property

        Public ReadOnly Property Diameter() As String
            Get
                Return m_Diameter
            End Get
        End Property

        Public ReadOnly Property System() As Integer
            Get
                Return m_System
            End Get
        End Property

        Public ReadOnly Property Elbow() As String
            Get
                Return m_Elbow
            End Get
        End Property

        Public ReadOnly Property IsFlexible() As Boolean
            Get
                Return m_IsFlexible
            End Get
        End Property

        ''' <summary>
        ''' Copied to the Fixed property of each straight pipe the supporters create.
        ''' </summary>
        Public ReadOnly Property IsFixed() As Boolean
            Get
                Return m_IsFixed
            End Get
        End Property

        ''' <summary>
        ''' Decides which existing connection the run starts from. With nothing at the start point
        ''' it returns Nothing and leaves cancel False, which is a free start. Otherwise it first
        ''' looks for a connection compatible with a prototype pipe of the current settings and
        ''' usable with the current system, adopting the connection's system when the database lists
        ''' it for the family. Failing that, it offers the first non-equipment connection whose
        ''' family, system and diameter are all in the database through PipeForm, then adopts that
        ''' connection's settings and rebuilds the supporter.
        ''' </summary>
        Public Function GetStartConnection(ByRef cancel As Boolean) As PipeSystemConnection
            cancel = False
            'Csőkönnyvtár + meglévő csőkapcsolatok ellenőrzése
            Dim l As List(Of PipeSystemConnection) = DrawingManager.Instance.GetPipeSystemConnectionsAt(m_StartPoint)
            ' cancel is set True up front, so every Return Nothing below reports a refusal; each
            ' successful return clears it first.
            If l.Count > 0 Then
                cancel = True
                ' Prototype pipe built only to test compatibility through CanConnect; this method
                ' never draws or stores it.
                Dim f As Pipe = TryCast(Activator.CreateInstance(Type.GetType("WeltaVex.Objects." & m_Table)), Pipe)
                f.Initialize(m_Family, m_Diameter, m_System)
                For Each c As PipeSystemConnection In l
                    'Kapcsolat összeféresemge
                    If c.CanConnect(f, f(0), False, True) Then
                        Dim sys As Integer = DrawingManager.Instance.GetSystemOfConnection(c)

                        ' Same system as the run: start from this connection unchanged.
                        If sys = m_System Then
                            'A kapcsolódási pont megegyezik a csőrsz. rendszer
                            'nélkül válasszuk ki a csövet és kezdjük el rajzolni!
                            cancel = False
                            Return DirectCast(c, PipeSystemConnection)
                        End If
                        ' A system of -1 means none is set at the connection. A non-empty accepted
                        ' list must contain the run's system, while an empty list lets the
                        ' connection take the run's system through SetValue. If the list is
                        ' non-empty but lacks the system, control falls through to the database
                        ' test below with sys still -1.
                        If sys = -1 Then
                            'A kapcsolódási ponton nincs csőrsz. rendszer meghatározva
                            If c.AcceptedSystemIds.Count > 0 Then
                                If c.AcceptedSystemIds.Contains(m_System) Then
                                    'Ha megengedheti akkor felveszi!
                                    cancel = False
                                    Return DirectCast(c, PipeSystemConnection)
                                End If
                            Else
                                c.SetValue("System", m_System)
                                cancel = False
                                Return c
                            End If
                        End If
                        ' Otherwise the run switches to the connection's system when
                        ' pipefamily_system lists that system for the run's family. Example:
                        ' family 3, run system 1, connection system 2; a record (3, 2) makes
                        ' m_System 2 and the run continues from this connection.
                        Dim t As WeltaVex.Database.Table = DatabaseManager.Instance("pipefamily_system")
                        If Not t Is Nothing Then
                            Dim i1 As WeltaVex.Database.Table.Index = t.GetIndex("familyid_systemid", "familyid", "systemid")
                            If Not i1 Is Nothing Then
                                i1.SetFilter(m_Family, sys)
                                If i1.FilterDataSet.RecordCount > 0 Then
                                    m_System = sys
                                    cancel = False
                                    Return c
                                End If
                            End If

                        End If

                    End If
                Next

                ' Second pass, reached only when no connection matched above. All three lookup
                ' tables and their indexes are needed, and a missing one ends the method with
                ' cancel still True.
                Dim tFamily As WeltaVex.Database.Table = DatabaseManager.Instance("pipefamily")
                Dim tSystem As WeltaVex.Database.Table = DatabaseManager.Instance("pipefamily_system")
                Dim tDiameter As WeltaVex.Database.Table = DatabaseManager.Instance("pipefamily_diameter")

                If tFamily Is Nothing Or tSystem Is Nothing Or tDiameter Is Nothing Then
                    Return Nothing
                End If

                Dim iFamily As WeltaVex.Database.Table.Index = tFamily.GetIndex("familyid", "familyid")
                Dim iFamilySystem As WeltaVex.Database.Table.Index = tSystem.GetIndex("familyid_systemid", "familyid", "systemid")
                Dim iFamilyDiameter As WeltaVex.Database.Table.Index = tDiameter.GetIndex("familyid_diameter", "familyid", "diameter")

                If iFamily Is Nothing Or iFamilySystem Is Nothing Or iFamilyDiameter Is Nothing Then
                    Return Nothing
                End If

                ' Equipment connections, of that exact type or derived from it, are skipped. For
                ' the rest, the connection's family, its family-system pair and its
                ' family-diameter pair must each exist, tested by filtering an index and checking
                ' the record count.
                For Each c As PipeSystemConnection In l

                    If c.GetType() Is GetType(EquipmentConnection) Then Continue For
                    If c.GetType.IsSubclassOf(GetType(EquipmentConnection)) Then Continue For
                    Dim connFamily As Integer = DrawingManager.Instance.GetFamilyOfConnection(c)
                    Dim connSystem As Integer = DrawingManager.Instance.GetSystemOfConnection(c)
                    Dim connDiameter As String = c.Diameter
                    iFamily.SetFilter(connFamily)
                    If iFamily.FilterDataSet.RecordCount <= 0 Then Continue For
                    iFamilySystem.SetFilter(connFamily, connSystem)
                    If iFamilySystem.FilterDataSet.RecordCount <= 0 Then Continue For
                    iFamilyDiameter.SetFilter(connFamily, connDiameter)
                    If iFamilyDiameter.FilterDataSet.RecordCount <= 0 Then Continue For

                    ' The dialog is shown only for the first connection that passes the three
                    ' checks: Cancel ends the whole search, and OK adopts that connection. The
                    ' Using block disposes the form on both paths.
                    Using frm As PipeForm = New PipeForm
                        frm.InitFamily(connFamily)
                        frm.InitForElbowTeeSelect(connSystem, connDiameter)
                        If DialogResult.OK <> VersionShift.ShowModal(frm, True) Then
                            Return Nothing
                        Else
                            ' Adopts the connection's family, system and diameter plus the
                            ' dialog's elbow, flexible and fixed choices, and rebuilds the
                            ' supporter from them, as a FlexibleSupporter or ElbowSupporter and
                            ' never as a DoubleElbowSupporter; this swap is why the method must
                            ' run before SetEnd.
                            m_System = connSystem
                            m_Family = connFamily
                            m_Diameter = connDiameter
                            m_Elbow = frm.Elbow
                            m_IsFlexible = frm.isFlexible
                            If m_IsFlexible Then
                                m_Supporter = New FlexibleSupporter(Me, m_DualDrawing, New Vector3d(m_DualX, m_DualY, m_DualZ), m_DualSystem)
                            Else
                                m_Supporter = New ElbowSupporter(Me, m_Elbow, m_DualDrawing, New Vector3d(m_DualX, m_DualY, m_DualZ), m_DualSystem)
                            End If
                            m_IsFixed = frm.isFixed
                            cancel = False
                            Return DirectCast(c, PipeSystemConnection)
                        End If
                    End Using
                Next
                ' No connection could be offered, so the start is refused.
                cancel = True
            End If
            ' Reached only when no connection lies at the start point, with cancel left False.
            Return Nothing

        End Function

        ''' <summary>
        ''' End connection of the run as the supporter laid it out, or Nothing when the last sample
        ''' was invalid or nothing is shown.
        ''' </summary>
        Public Function GetEndConnection() As PipeSystemConnection
            Return m_Supporter.EndConnection
        End Function

        ''' <summary>
        ''' Through the supporter, saves the shown pieces to the document and erases the hidden
        ''' ones.
        ''' </summary>
        Public Sub Store()
            If Not m_Supporter Is Nothing Then
                m_Supporter.Store()
            End If
        End Sub

        ''' <summary>
        ''' Selects which of the two drags Sampler serves.
        ''' </summary>
        Enum Mode
            StartPoint
            EndPoint
        End Enum
        ''' <summary>
        ''' In start mode it asks for a point with ortho and 3D input and keeps it as the start
        ''' point; an identical point returns NoChange so AutoCAD skips the redraw. In end mode the
        ''' supporter samples the point and lays out the run.
        ''' </summary>
        Protected Overrides Function Sampler(ByVal prompts As JigPrompts) As SamplerStatus
            If m_Mode = Mode.StartPoint Then
                Dim pPointOpts As JigPromptPointOptions = New JigPromptPointOptions
                pPointOpts.UserInputControls = UserInputControls.GovernedByOrthoMode Or UserInputControls.Accept3dCoordinates
                pPointOpts.Message = "Kezdőpozíció: "
                Dim ppr As PromptPointResult = prompts.AcquirePoint(pPointOpts)

                If m_Point.Equals(ppr.Value) Then
                    Return SamplerStatus.NoChange
                Else
                    m_Point = ppr.Value
                    m_StartPoint = m_Point
                    Return SamplerStatus.OK
                End If
            Else
                Return m_Supporter.Sampler(prompts)
            End If

        End Function

        ''' <summary>
        ''' Drawing is left entirely to the supporter, whose pieces exist only after SetDrawStart
        ''' has created them.
        ''' </summary>
        Protected Overrides Function WorldDraw(ByVal draw As Autodesk.AutoCAD.GraphicsInterface.WorldDraw) As Boolean
            m_Supporter.WorldDraw(draw)
            Return True
        End Function

        ''' <summary>
        ''' Secondary jig run from EndDraw to let the user pick a side along a crossed pipe. It
        ''' draws a red line from a fixed anchor along a given vector, flips it to the opposite side
        ''' when the cursor lies behind the vector, and keeps the owning PipeJig's preview drawn
        ''' with it.
        ''' </summary>
        Private Class DirectionJig
            Inherits DrawJig

            ''' <summary>
            ''' World units per screen pixel near the anchor, refreshed in ViewportDraw; it stays 1
            ''' until the first viewport draw.
            ''' </summary>
            Private m_Norm As Double = 1
            Private m_Jig As PipeJig
            Private m_ActPoint As Point3d
            Private m_Point As Point3d
            Private m_Vector As Vector3d

            ''' <summary>
            ''' m_ActPoint starts at the anchor, so a first sample at the same spot reports
            ''' NoChange.
            ''' </summary>
            Public Sub New(ByVal jig As PipeJig, ByVal pnt As Point3d, ByVal v As Vector3d)
                m_ActPoint = pnt
                m_Jig = jig
                m_Point = pnt
                m_Vector = v
            End Sub

            ''' <summary>
            ''' True when the cursor lies behind the plane through the anchor perpendicular to
            ''' m_Vector, that is when the dot product of m_Vector with the vector from the anchor
            ''' to the cursor is negative. Example: m_Vector (1,0,0) and the cursor at anchor +
            ''' (-5,2,0) give -5, so True.
            ''' </summary>
            Public Function Rotate() As Boolean
                Dim deg As Double = m_Vector.DotProduct(m_Point.GetVectorTo(m_ActPoint))
                Return deg < 0
            End Function

            ''' <summary>
            ''' Same point prompt as the end drag, with a rubber band from the fixed anchor; only
            ''' the cursor point changes between samples.
            ''' </summary>
            Protected Overrides Function Sampler(ByVal prompts As JigPrompts) As SamplerStatus
                Dim pPointOpts As JigPromptPointOptions = New JigPromptPointOptions
                pPointOpts.UserInputControls = UserInputControls.GovernedByOrthoMode Or UserInputControls.Accept3dCoordinates
                pPointOpts.Message = "Végpozíció: "
                pPointOpts.BasePoint = m_Point
                pPointOpts.UseBasePoint = True
                Dim ppr As PromptPointResult = prompts.AcquirePoint(pPointOpts)

                If m_ActPoint.Equals(ppr.Value) Then
                    Return SamplerStatus.NoChange
                Else
                    m_ActPoint = ppr.Value
                    Return SamplerStatus.OK
                End If
            End Function

            ''' <summary>
            ''' Besides measuring the zoom, this forwards the viewport draw to the owning PipeJig so
            ''' its preview keeps its viewport-dependent graphics.
            ''' </summary>
            Protected Overrides Sub ViewportDraw(ByVal draw As Autodesk.AutoCAD.GraphicsInterface.ViewportDraw)
                MyBase.ViewportDraw(draw)
                Dim fac As Point2d = draw.Viewport.GetNumPixelsInUnitSquare(m_Point)
                ' GetNumPixelsInUnitSquare gives pixels per unit along X and Y; 2/(fx+fy) is the
                ' inverse of their mean. Example: 4 pixels per unit both ways gives 0.25 units per
                ' pixel.
                m_Norm = 2 / (fac.X + fac.Y)
                If Not m_Jig Is Nothing Then
                    m_Jig.ViewportDraw(draw)
                End If
            End Sub

            ''' <summary>
            ''' Returns False when DrawingManager.IsDrawing is False. The line is 50 pixels long at
            ''' any zoom: with m_Norm 0.25 it runs 12.5 units along the unit vector of m_Vector,
            ''' reversed when Rotate is True.
            ''' </summary>
            Protected Overrides Function WorldDraw(ByVal draw As Autodesk.AutoCAD.GraphicsInterface.WorldDraw) As Boolean
                If Not DrawingManager.Instance.IsDrawing() Then Return False
                Dim num As Double = 1
                If Rotate() Then num = -1 * num
                Dim l As Line = New Line(m_Point, m_Point + 50 * num * m_Norm * m_Vector / m_Vector.Length)
                Using l
                    l.Color = Autodesk.AutoCAD.Colors.Color.FromColor(Global.System.Drawing.Color.Red)
                    l.LineWeight = LineWeight.LineWeight200
                    draw.Geometry.Draw(l)
                End Using
                ' Draws the owning PipeJig's preview through its WorldDraw, so the run stays
                ' visible while the side is chosen.
                If Not m_Jig Is Nothing Then m_Jig.WorldDraw(draw)
            End Function
        End Class

        Partial Private MustInherit Class Supporter
            ''' <summary>
            ''' Base of the three layout strategies. It owns the straight pieces, m_Pipe0 from the
            ''' start connection and m_Pipe1 after the bend, each with a flag telling whether it is
            ''' shown now; subclasses add the bend and implement Changed, which lays out a cursor
            ''' point, and Connect, which attempts a closing join in EndDraw. m_Point holds the last
            ''' end sample for the NoChange test.
            ''' </summary>
            Protected m_Point As Point3d
            Protected m_EndPoint As Point3d
            ''' <summary>
            ''' Starts True, so nothing is drawn before the first valid sample; FlexibleSupporter
            ''' clears it in its constructor, and Sampler and each Changed reset it on every sample.
            ''' </summary>
            Protected m_Invalid As Boolean = True
            ''' <summary>
            ''' Connection the run grows from. SetDrawStart may swap it for an end of a replacement
            ''' pipe, and FlexibleSupporter moves it onto its own first pipe while dragging.
            ''' </summary>
            Protected m_Connection As PipeSystemConnection = Nothing
            Protected m_StartPoint As Point3d
            ''' <summary>
            ''' Copy of the pipe owning the start connection, made by the elbow supporters when they
            ''' cut that pipe back; the original is erased and the copy takes its links.
            ''' </summary>
            Protected m_PipeReplacer As Pipe = Nothing

            ''' <summary>
            ''' The pieces are built in SetDrawStart and afterwards only moved and relinked; a False
            ''' flag makes WorldDraw skip the piece and Store erase it instead of saving it.
            ''' </summary>
            Protected m_Pipe0 As Pipe
            Protected m_Pipe0Draw As Boolean = False
            Protected m_Pipe1 As Pipe
            Protected m_Pipe1Draw As Boolean = False

            'Kijelölt kezdőpont geometria jellemzői
            Protected m_DualDrawing As Boolean = False
            ''' <summary>
            ''' Offset of the twin run and the system of its pieces; m_ConnectionDual is the
            ''' connection found at the start point plus this offset, if there is one.
            ''' </summary>
            Protected m_DualOffset As Vector3d
            Protected m_DualSystem As Integer
            Protected m_ConnectionDual As PipeSystemConnection = Nothing
            Protected m_Pipe0Dual As Pipe
            Protected m_Pipe1Dual As Pipe


            Protected m_Owner As PipeJig

            ''' <summary>
            ''' Orientation from SetDrawStart: turning a bend piece built at the origin by pi plus
            ''' m_BaseAngle about m_BaseNormal, then by minus m_ConnAngle about m_ConnNormal, gives
            ''' it the orientation of the start connection.
            ''' </summary>
            Protected m_BaseAngle As Double
            Protected m_BaseNormal As Vector3d
            Protected m_ConnAngle As Double
            Protected m_ConnNormal As Vector3d
            ''' <summary>
            ''' Attempts a closing join between the run's end connection ec and a connection c found
            ''' at the end point; returns True when it joined and saved.
            ''' </summary>
            Protected MustOverride Function Connect(ByVal c As PipeSystemConnection, ByVal ec As PipeSystemConnection) As Boolean
            ''' <summary>
            ''' Lays out the pieces for cursor point p, sets status, and returns True when it
            ''' handled the point; Sampler falls back to a plain straight pipe only on False.
            ''' </summary>
            Protected MustOverride Function Changed(ByVal p As Point3d, ByRef status As SamplerStatus) As Boolean

            Public ReadOnly Property EndPoint() As Point3d
                Get
                    Return m_EndPoint
                End Get
            End Property

            Public ReadOnly Property Invalid() As Boolean
                Get
                    Return m_Invalid
                End Get
            End Property

            ''' <summary>
            ''' Base end: the far end of m_Pipe0, once a valid sample has shown it.
            ''' </summary>
            Public Overridable ReadOnly Property EndConnection() As PipeSystemConnection
                Get
                    If (Not m_Invalid And m_Pipe0Draw) Then
                        Return m_Pipe0(1)
                    Else
                        Return Nothing
                    End If
                End Get
            End Property

            ''' <summary>
            ''' Only stores the shared settings; the pieces are created later in SetDrawStart.
            ''' </summary>
            Public Sub New(ByVal Owner As PipeJig, ByVal DualDrawing As Boolean, ByVal DualOffset As Vector3d, ByVal DualSystem As Integer)
                m_Owner = Owner
                m_DualDrawing = DualDrawing
                m_DualOffset = DualOffset
                m_DualSystem = DualSystem
            End Sub

            ''' <summary>
            ''' A run goes on from the connection c where there is one. Its vector is split into a
            ''' turn about Z (base) and a tilt out of the XY plane (connection) for the pieces the
            ''' supporters turn into place.
            ''' </summary>
            Public Overridable Sub SetDrawStart(ByVal c As PipeSystemConnection, ByVal p As Point3d)
                m_Connection = c
                m_StartPoint = p
                ' Defaults for a free start: no turn and no tilt, so the bend pieces keep their
                ' build orientation apart from the pi turn.
                m_BaseNormal = Vector3d.ZAxis
                m_BaseAngle = 0
                m_ConnNormal = Vector3d.YAxis
                m_ConnAngle = 0
                If c Is Nothing Then Return
                m_StartPoint = c.Point
                ' Example: the normalized connection vector (1,0,1) gives flat (0.707,0,0),
                ' m_BaseAngle 0, m_ConnNormal the Y axis and m_ConnAngle pi/4. A vector along -Y
                ' gives m_BaseAngle 3*pi/2, because the angle is measured about Z from 0 to 2*pi.
                ' A vertical vector has no flat part, so the X axis is used and m_ConnAngle
                ' becomes pi/2.
                Dim flat As New Vector3d(c.Vector.X, c.Vector.Y, 0)
                If flat.IsZeroLength() Then flat = Vector3d.XAxis
                m_BaseAngle = Vector3d.XAxis.GetAngleTo(flat, Vector3d.ZAxis)
                m_ConnNormal = Vector3d.ZAxis.CrossProduct(flat).GetNormal()
                m_ConnAngle = c.Vector.GetAngleTo(flat, m_ConnNormal)
                ' The twin starts on the first connection found at the offset point, if any; when
                ' none is found, the twin pieces are still laid out, just without a link at their
                ' start.
                If m_DualDrawing Then
                    Dim l As List(Of PipeSystemConnection) = DrawingManager.Instance.GetPipeSystemConnectionsAt(m_StartPoint + m_DualOffset)
                    If l.Count > 0 Then m_ConnectionDual = l(0)
                End If
            End Sub

            ''' <summary>
            ''' Snaps to a 1e-7 grid so that the = 0 tests accept rounding noise: values smaller
            ''' than 5e-8 in size become 0, so 3e-8 gives 0 while 2e-7 stays 2e-7.
            ''' </summary>
            Public Function Round(ByVal value As Double) As Double
                Return Math.Round(value / 0.0000001, 0) * 0.0000001
            End Function

            ''' <summary>
            ''' Joins the finished run's end to the drawing and stops at the first success. A
            ''' connection at the end point that faces the end, within ConnectDelta of pi, is linked
            ''' directly. Otherwise the subclass Connect gets a try with each connection. Finally,
            ''' when a tee is configured and the run ends on a pipe, a tee, or a tee with an elbow,
            ''' is inserted into a pipe under the end point, and the run's last pipe is cut back to
            ''' meet it. Returns False when nothing was joined.
            ''' </summary>
            Public Function EndDraw() As Boolean
                Dim ec As PipeSystemConnection = EndConnection
                Dim cons As List(Of PipeSystemConnection) = DrawingManager.Instance.GetPipeSystemConnections(ec.Point, ec.Owner, False, True)
                If (cons.Count > 0) Then
                    For Each c As PipeSystemConnection In cons
                        ' GetAngleTo without a reference vector gives 0 to pi; a value near pi
                        ' means the two ends face each other.
                        Dim p As Double = c.Vector.GetAngleTo(ec.Vector)
                        If Math.Abs(p - Math.PI) < ConnectDelta() Then
                            c.Connect(ec)
                            c.Owner.Modified(DrawingManager.Instance.Document)
                            ec.Owner.Modified(DrawingManager.Instance.Document)
                            Return True
                        End If

                        If Connect(c, ec) Then
                            Return True
                        End If
                    Next
                End If

                'Elemmel próbálkozunk, akinek tee mezője van ott próbálkozunk csak! 
                If (Not m_Owner.m_Tee.Equals("")) And ec.Owner.GetType.IsSubclassOf(GetType(Pipe)) Then
                    ' Pipes under the end point are the candidates for the tee; the tee is built
                    ' at the origin with the run's system and is moved only when a fitting pipe is
                    ' found.
                    Dim l As List(Of Pipe) = DrawingManager.Instance.GetPipesUnder(DrawingManager.Instance.Document, ec.Point)
                    If l.Count > 0 Then
                        'Tee hozzákapcsolása.
                        Dim t As New Tee
                        t.Initialize(m_Owner.m_Tee)
                        t.SetSystem(m_Pipe0.System)
                        t.CreateObject(New Point3d(0, 0, 0))
                        Dim p0 As Pipe = DirectCast(ec.Owner, Pipe)
                        ' The run's last pipe must be longer than the tee's Length1, because it is
                        ' cut back by that much.
                        If p0.Length > t.Length1 Then
                            For Each pc As Pipe In l
                                Dim p1 As Double = ec.Vector.GetAngleTo(pc(0).Vector)
                                Dim p As Double = Math.PI / 60
                                ' p1 is the angle between the run's end and the crossed pipe. The
                                ' tee fits when its own angle equals p1, or equals pi minus p1, in
                                ' which case it is turned half round and its connections are
                                ' swapped. The first test rounds to 3 degree steps, so it passes
                                ' differences under 1.5 degrees; the second test is on the 1e-7
                                ' grid. Example: a 90 degree tee on a run ending square to the
                                ' pipe gives p1 = pi/2 and passes the first form.
                                If Math.Round((t.Angle * Math.PI / 180 - p1) / p, 0) = 0 Or Math.Round((t.Angle * Math.PI / 180 + p1 - Math.PI) / p) = 0 Then
                                    If Round(t.Angle * Math.PI / 180 - p1) = 0 Or Round(t.Angle * Math.PI / 180 + p1 - Math.PI) = 0 Then
                                        t.Displace(t.Position.GetVectorTo(ec.Point))
                                        If DrawingManager.Instance.CanInsertToPipe(t, pc) Then
                                            DrawingManager.Instance.InsertToPipe(t, pc)
                                            If Round(t.Angle * Math.PI / 180 + p1 - Math.PI) = 0 Then
                                                t.Rotate(Math.PI, t.Normal, t.Position)
                                                DrawingManager.Instance.AlternateConnections(t)
                                            End If
                                            ' s1 holds the run's end direction and the tee's main
                                            ' direction, and s2 holds the tee's branch and main
                                            ' directions; turning the tee by pi minus the angle
                                            ' between their normals about its main axis brings the
                                            ' branch into the plane of the run's end.
                                            Dim s1 As Plane = New Plane(ec.Point, ec.Vector, t(0).Vector)
                                            Dim s2 As Plane = New Plane(ec.Point, t(1).Vector, t(0).Vector)
                                            Dim r As Double = s1.Normal.GetAngleTo(s2.Normal, t(0).Vector)
                                            t.Rotate(Math.PI - r, t(0).Vector, t.Position)
                                            ' The run's last pipe is shortened by the branch
                                            ' length, so its end meets the branch end, and then
                                            ' the two are linked.
                                            CutBack(ec, t.Length1)
                                            t(1).Connect(ec)
                                            t.Modified(DrawingManager.Instance.Document)
                                            p0.Modified(DrawingManager.Instance.Document)
                                            Return True
                                        Else
                                            ' Tee moved back to the origin, so the next candidate
                                            ' pipe starts from the same placement.
                                            t.Displace(t.Position.GetVectorTo(New Point3d(0, 0, 0)))
                                        End If
                                    End If
                                End If
                            Next
                        End If

                        ' Tee with elbow: an elbow on the tee's branch lets the run meet the
                        ' crossed pipe at another angle. The elbow is built at the origin and must
                        ' be insertable on the tee's branch connection.
                        If (Not m_Owner.m_Elbow.Equals("")) Then
                            Dim e As New Elbow
                            e.Initialize(m_Owner.m_Elbow)
                            e.SetSystem(m_Pipe0.System)
                            e.CreateObject(New Point3d(0, 0, 0))
                            If DrawingManager.Instance.CanInsertToConnection(e, t(1)) Then
                                ' om2 is the angle the run must make with the crossed pipe for the
                                ' tee branch and elbow to reach it: pi minus the tee and elbow
                                ' angles, and it must be positive. The sine rule gives l1, the
                                ' distance along the crossed pipe from the run's end point to the
                                ' tee, and l0, the cut-back of the run's pipe, which includes the
                                ' elbow's Length0. Example: 45 degree tee and elbow give om2 =
                                ' pi/2; with t.Length1 + e.Length1 = 100, l1 = 70.71 and l0 =
                                ' e.Length0 + 70.71.
                                Dim om2 As Double = Math.PI - ((Math.PI * (t.Angle + e.Angle)) / 180)
                                If om2 > DrawingManager.Tolerance.EqualPoint Then
                                    Dim l0 As Double = e.Length0 + (t.Length1 + e.Length1) * Math.Sin(Math.PI * t.Angle / 180) / Math.Sin(om2)
                                    Dim l1 As Double = (t.Length1 + e.Length1) * Math.Sin(Math.PI * e.Angle / 180) / Math.Sin(om2)
                                    If p0.Length > l0 Then
                                        For Each pc As Pipe In l
                                            Dim p1 As Double = ec.Vector.GetAngleTo(pc(0).Vector)
                                            ' Same angle match as for the plain tee, with a 0.01
                                            ' radian tolerance; r marks the supplementary case, in
                                            ' which tee and elbow are turned half round later.
                                            If Math.Abs(p1 - om2) < 0.01 Or Math.Abs(p1 + om2 - Math.PI) < 0.01 Then
                                                Dim r As Boolean = Math.Abs(p1 + om2 - Math.PI) < 0.01
                                                ' c is the dot product of the run's end direction
                                                ' with the crossed pipe's end-1 vector, and it
                                                ' decides on which side of the end point the tee
                                                ' goes. A negative c puts the tee at minus l1 along
                                                ' that vector, a positive c puts it at plus l1 with
                                                ' r flipped, and a c near zero, where the run is
                                                ' square to the pipe, tries both sides.
                                                Dim c As Double = ec.Vector.DotProduct(pc(1).Vector)
                                                Dim p As Point3d
                                                If c < -DrawingManager.Tolerance.EqualPoint Then
                                                    'Jó irány
                                                    p = ec.Point - l1 * pc(1).Vector
                                                    t.Displace(t.Position.GetVectorTo(p))
                                                    If Not DrawingManager.Instance.CanInsertToPipe(t, pc) Then
                                                        t.Displace(t.Position.GetVectorTo(New Point3d(0, 0, 0)))
                                                        Continue For
                                                    End If
                                                ElseIf c > DrawingManager.Tolerance.EqualPoint Then
                                                    'Rossz irány
                                                    p = ec.Point + l1 * pc(1).Vector
                                                    t.Displace(t.Position.GetVectorTo(p))
                                                    If DrawingManager.Instance.CanInsertToPipe(t, pc) Then
                                                        r = Not r
                                                    Else
                                                        t.Displace(t.Position.GetVectorTo(New Point3d(0, 0, 0)))
                                                        Continue For
                                                    End If
                                                Else
                                                    Dim p2 As Point3d = ec.Point - l1 * pc(1).Vector
                                                    t.Displace(t.Position.GetVectorTo(p2))
                                                    Dim t1 As Boolean = DrawingManager.Instance.CanInsertToPipe(t, pc)
                                                    Dim p3 As Point3d = ec.Point + l1 * pc(1).Vector
                                                    t.Displace(t.Position.GetVectorTo(p3))
                                                    Dim t2 As Boolean = DrawingManager.Instance.CanInsertToPipe(t, pc)

                                                    ' When both sides are insertable, the user picks one
                                                    ' in a DirectionJig drag anchored at the end point:
                                                    ' Rotate True, with the cursor behind the pipe's
                                                    ' vector, selects the minus side, and a cancelled
                                                    ' drag keeps the plus side. With one insertable side
                                                    ' that side is taken; with none the tee goes back to
                                                    ' the origin and the next pipe is tried.
                                                    If (t1 And t2) Then
                                                        Dim alt As Boolean = False
                                                        Dim dj As DirectionJig = New DirectionJig(m_Owner, ec.Point, pc(1).Vector)
                                                        Dim pr As PromptResult = m_Owner.m_Editor.Drag(dj)
                                                        If pr.Status = PromptStatus.OK Then alt = dj.Rotate()
                                                        If alt Then
                                                            p = p2
                                                            r = Not r
                                                        Else
                                                            p = p3
                                                        End If
                                                    ElseIf t1 Then
                                                        p = p2
                                                        r = Not r
                                                    ElseIf t2 Then
                                                        p = p3
                                                    Else
                                                        t.Displace(t.Position.GetVectorTo(New Point3d(0, 0, 0)))
                                                        Continue For
                                                    End If

                                                    t.Displace(t.Position.GetVectorTo(p))
                                                End If

                                                ' The elbow's position goes to the tee's branch
                                                ' point and is pushed out by the Distance of the
                                                ' elbow's end 1; the elbow is then turned so its end
                                                ' 1 points against the branch. r0 falls back to a
                                                ' perpendicular of the branch when the two vectors
                                                ' are parallel and their cross product is zero.
                                                DrawingManager.Instance.InsertToPipe(t, pc)
                                                e.Displace(e.Position.GetVectorTo(t(1).Point))
                                                e.Displace(CType(e(1), FittingConnection).Distance * t(1).Vector)
                                                Dim r0 As Vector3d = (-e(1).Vector).CrossProduct(t(1).Vector)
                                                If r0.IsZeroLength Then
                                                    r0 = t(1).Vector.GetPerpendicularVector()
                                                End If
                                                e.Rotate((-e(1).Vector).GetAngleTo(t(1).Vector, r0), r0, e.Position())
                                                e(1).Connect(t(1))
                                                ' In the supplementary case both fittings turn half
                                                ' round about the tee's normal and the tee's
                                                ' connections are swapped, as for the plain tee.
                                                If (r) Then
                                                    e.Rotate(Math.PI, t.Normal, t.Position)
                                                    t.Rotate(Math.PI, t.Normal, t.Position)
                                                    DrawingManager.Instance.AlternateConnections(t)
                                                End If

                                                ' The plane alignment used for the plain tee, here
                                                ' applied to tee and elbow together. The run's pipe
                                                ' is then cut back by l0, and the elbow is turned
                                                ' about the branch axis until its free end,
                                                ' projected with respect to that axis, matches the
                                                ' reversed run direction, before it is linked to the
                                                ' run's end.
                                                Dim s1 As Plane = New Plane(ec.Point, ec.Vector, t(0).Vector)
                                                Dim s2 As Plane = New Plane(ec.Point, t(1).Vector, t(0).Vector)
                                                Dim r1 As Double = s1.Normal.GetAngleTo(s2.Normal, t(0).Vector)
                                                e.Rotate(Math.PI - r1, t(0).Vector, t.Position)
                                                t.Rotate(Math.PI - r1, t(0).Vector, t.Position)
                                                CutBack(ec, l0)
                                                e.Rotate(e(0).Vector.OrthoProjectTo(t(1).Vector).GetAngleTo(-ec.Vector.OrthoProjectTo(t(1).Vector)), t(1).Vector, t(1).Point)
                                                e(0).Connect(ec)
                                                DrawingManager.Instance.AlternateConnections(e)
                                                e.Modified(DrawingManager.Instance.Document)
                                                t.Modified(DrawingManager.Instance.Document)
                                                p0.Modified(DrawingManager.Instance.Document)
                                                Return True
                                            End If
                                        Next
                                    End If
                                End If
                            End If
                            ' Reached when neither the tee nor the tee with elbow fit: the
                            ' temporary elbow is erased from the document, and the tee after it.
                            e.Erase(DrawingManager.Instance.Document)
                        End If

                        t.Erase(DrawingManager.Instance.Document)
                    End If
                End If
                Return False

            End Function


            ''' <summary>
            ''' Angular tolerance, in radians, for treating two ends as facing each other in
            ''' EndDraw; 1e-7 here, and FlexibleSupporter overrides it.
            ''' </summary>
            Protected Overridable Function ConnectDelta() As Double
                Return 0.0000001
            End Function


            ''' <summary>
            ''' Shortens the pipe owning connection c by l at the end c sits on, moving that end by
            ''' l against the connection's vector; a negative l lengthens the pipe, which
            ''' FlexibleSupporter uses to give back an earlier cut. Example: a 1000 long pipe cut by
            ''' 150 becomes 850, and a later call with -150 restores 1000. Returns False when the
            ''' pipe is not longer than a positive l, and, as a VB function with no return on that
            ''' path, also when the owner is not a Pipe subclass.
            ''' </summary>
            Protected Function CutBack(ByVal c As PipeSystemConnection, ByVal l As Double) As Boolean

                If c.Owner.GetType.IsSubclassOf(GetType(Pipe)) Then
                    Dim p As Pipe = DirectCast(c.Owner, Pipe)
                    If p.Length > l Or l < 0 Then
                        If (c.Index = 0) Then
                            p.Transform(p(0).Point - l * p(0).Vector, p(1).Point)
                        Else
                            p.Transform(p(0).Point, p(1).Point - l * p(1).Vector)
                        End If
                        Return True
                    Else
                        Return False
                    End If
                End If
            End Function

            ''' <summary>
            ''' Commits the run. The owner of the start connection is saved when m_Pipe0 or the
            ''' replacement pipe exists and is not that owner; shown pieces are saved through
            ''' Modified and hidden ones are erased without touching their links, and the twins
            ''' follow the same flags. Subclasses call this first and then handle their bend pieces.
            ''' </summary>
            Public Overridable Sub Store()
                If Not m_Connection Is Nothing Then
                    If (Not m_Pipe0 Is Nothing AndAlso Not m_Connection.Owner Is m_Pipe0) Or (Not m_PipeReplacer Is Nothing AndAlso Not m_Connection.Owner Is m_PipeReplacer) Then
                        m_Connection.Owner.Modified(DrawingManager.Instance.Document)
                    End If
                End If
                If m_Pipe0Draw AndAlso Not m_Pipe0 Is Nothing Then
                    m_Pipe0.Modified(DrawingManager.Instance.Document)
                End If
                If Not m_Pipe0Draw AndAlso Not m_Pipe0 Is Nothing Then
                    m_Pipe0.EraseWithoutConnections(DrawingManager.Instance.Document)
                End If
                If m_Pipe1Draw AndAlso Not m_Pipe1 Is Nothing Then
                    m_Pipe1.Modified(DrawingManager.Instance.Document)
                End If
                If Not m_Pipe1Draw AndAlso Not m_Pipe1 Is Nothing Then
                    m_Pipe1.EraseWithoutConnections(DrawingManager.Instance.Document)
                End If

                'Double flag
                If m_DualDrawing Then
                    If Not m_ConnectionDual Is Nothing Then
                        m_ConnectionDual.Owner.Modified(DrawingManager.Instance.Document)
                    End If
                    If m_Pipe0Draw AndAlso Not m_Pipe0Dual Is Nothing Then
                        m_Pipe0Dual.Modified(DrawingManager.Instance.Document)
                    End If
                    If Not m_Pipe0Draw AndAlso Not m_Pipe0Dual Is Nothing Then
                        m_Pipe0Dual.EraseWithoutConnections(DrawingManager.Instance.Document)
                    End If
                    If m_Pipe1Draw AndAlso Not m_Pipe1Dual Is Nothing Then
                        m_Pipe1Dual.Modified(DrawingManager.Instance.Document)
                    End If
                    If Not m_Pipe1Draw AndAlso Not m_Pipe1Dual Is Nothing Then
                        m_Pipe1Dual.EraseWithoutConnections(DrawingManager.Instance.Document)
                    End If
                End If

            End Sub

            ''' <summary>
            ''' Nothing is drawn while the layout is invalid; each shown piece is fetched from
            ''' WrapperCache by its handle and drawn, and the Using block disposes the fetched
            ''' object afterwards.
            ''' </summary>
            Public Overridable Sub WorldDraw(ByVal draw As Autodesk.AutoCAD.GraphicsInterface.WorldDraw)
                If Invalid Then Exit Sub

                If Not m_Pipe0 Is Nothing And m_Pipe0Draw Then
                    Using dbo As DBObject = WrapperCache.Instance.GetDBObject(DrawingManager.Instance.Document, m_Pipe0.Handle)
                        draw.Geometry.Draw(dbo)
                    End Using
                End If
                If Not m_Pipe1 Is Nothing And m_Pipe1Draw Then
                    Using dbo As DBObject = WrapperCache.Instance.GetDBObject(DrawingManager.Instance.Document, m_Pipe1.Handle)
                        draw.Geometry.Draw(dbo)
                    End Using
                End If

                If (m_DualDrawing) Then

                    If Not m_Pipe0Dual Is Nothing And m_Pipe0Draw Then
                        Using dbo As DBObject = WrapperCache.Instance.GetDBObject(DrawingManager.Instance.Document, m_Pipe0Dual.Handle)
                            draw.Geometry.Draw(dbo)
                        End Using
                    End If
                    If Not m_Pipe1Dual Is Nothing And m_Pipe1Draw Then
                        Using dbo As DBObject = WrapperCache.Instance.GetDBObject(DrawingManager.Instance.Document, m_Pipe1Dual.Handle)
                            draw.Geometry.Draw(dbo)
                        End Using
                    End If
                End If
            End Sub

            ''' <summary>
            ''' End-drag sampling: the rubber band starts at the subclass's BasePoint, which is the
            ''' start, the elbow corner or a point by the arc. A moved cursor goes to Changed when
            ''' there is a start connection; without one, or when Changed returns False, m_Pipe0 is
            ''' stretched from the start to the cursor, with its twin offset, and the layout becomes
            ''' valid.
            ''' </summary>
            Public Function Sampler(ByVal prompts As JigPrompts) As SamplerStatus
                Dim pPointOpts As New JigPromptPointOptions
                pPointOpts.UserInputControls = UserInputControls.GovernedByOrthoMode Or UserInputControls.Accept3dCoordinates
                pPointOpts.Message = "Végpozíció: "
                pPointOpts.BasePoint = BasePoint
                pPointOpts.UseBasePoint = True
                Dim ppr As PromptPointResult = prompts.AcquirePoint(pPointOpts)
                If m_Point.Equals(ppr.Value) Then
                    Return SamplerStatus.NoChange
                Else
                    m_Point = ppr.Value
                    m_EndPoint = m_Point
                    Dim s As SamplerStatus
                    If Not (m_Connection Is Nothing) AndAlso Changed(m_EndPoint, s) Then
                        Return s
                    End If
                    m_Pipe0.Transform(m_StartPoint, m_EndPoint)
                    If (m_DualDrawing) Then m_Pipe0Dual.Transform(m_StartPoint + m_DualOffset, m_EndPoint + m_DualOffset)
                    m_Pipe0Draw = True
                    m_Invalid = False
                    Return SamplerStatus.OK
                End If
            End Function

            ''' <summary>
            ''' Anchor of the rubber band; subclasses override it to follow the bend while the bend
            ''' is shown.
            ''' </summary>
            Public Overridable ReadOnly Property BasePoint() As Point3d
                Get
                    Return m_StartPoint
                End Get
            End Property


        End Class

        ''' <summary>
        ''' Lays out a flexible run: a straight pipe along the start axis, an arc of fixed radius
        ''' bending toward the cursor, and a straight pipe from the arc's end to the cursor. The arc
        ''' needs its tangent length of straight pipe before the bend, so the pipe the run starts
        ''' from is cut back by that length, and the cut is given back before each new layout.
        ''' Starting on a straight pipe, it takes that pipe over; starting elsewhere, it first draws
        ''' a straight extension and then bends on it.
        ''' </summary>
        Private Class FlexibleSupporter
            Inherits Supporter

            ''' <summary>
            ''' True when the pipe m_Connection sits on may be shortened to make room for the arc.
            ''' </summary>
            Private m_CanCutBack As Boolean = False
            ''' <summary>
            ''' Largest bend the current pipe can hold: pi - 2*atan(R/L), which equals 2*atan(L/R),
            ''' the angle whose tangent length R*tan(angle/2) is the whole pipe length L. Example: L
            ''' = R gives pi/2.
            ''' </summary>
            Private m_MaxAlpha As Double = 0
            ''' <summary>
            ''' Bend radius: radiusmult from the database, or 5 when missing, times the value
            ''' DrawingManager.GetDiameterNum returns for the diameter.
            ''' </summary>
            Private m_Radius As Double
            ''' <summary>
            ''' Length currently cut from the start pipe, kept so the next sample can give it back
            ''' with a negative CutBack before cutting again; 0 means uncut.
            ''' </summary>
            Private m_CutLength As Double = 0
            Private m_Arc As Pipe
            Private m_ArcDual As Pipe
            Private m_ArcDraw As Boolean = False
            ''' <summary>
            ''' Placement of the arc beyond its build orientation, a roll about the start axis and a
            ''' shift along it; PlaceArc(True) undoes both before a new layout.
            ''' </summary>
            Private m_ArcAngle As Double
            Private m_ArcDisplace As Double
            ''' <summary>
            ''' Point on the start axis where the arc is anchored, from which the cursor angle is
            ''' measured.
            ''' </summary>
            Private m_ArcPoint As Point3d
            ''' <summary>
            ''' Connection the run started on before the straight extension took over as start;
            ''' Store saves its owner.
            ''' </summary>
            Private m_SavedConnection As PipeSystemConnection = Nothing
            Private m_SavedConnectionDual As PipeSystemConnection = Nothing
            ''' <summary>
            ''' Index of m_Pipe0's end opposite the one m_Connection sits on.
            ''' </summary>
            Private m_ConnNum As Integer


            Public Sub New(ByVal Owner As PipeJig, ByVal DualDrawing As Boolean, ByVal DualOffset As Vector3d, ByVal DualSystem As Integer)
                MyBase.New(Owner, DualDrawing, DualOffset, DualSystem)
                ' The flexible layout counts as valid from the start, unlike the base default.
                m_Invalid = False
            End Sub

            Public Overrides Sub SetDrawStart(ByVal c As PipeSystemConnection, ByVal p As Point3d)
                MyBase.SetDrawStart(c, p)
                ' Cutting back is allowed only without dual drawing, on a start connection owned
                ' by a Pipe subclass that is not an arc.
                m_CanCutBack = (Not m_DualDrawing) AndAlso Not c Is Nothing AndAlso (c.Owner.GetType.IsSubclassOf(GetType(Pipe))) AndAlso Not DirectCast(c.Owner, Pipe).Arc
                m_Radius = GetRadiusMult() * DrawingManager.GetDiameterNum(m_Owner.m_Diameter)

                ' The start pipe is replaced by a new pipe with the same end points built from the
                ' run's settings. The far end's link is copied onto the new pipe, the object on
                ' the far side is relinked to it and saved, the near end becomes the start
                ' connection with its link dropped, and the original is erased. The copy is shown
                ' from the outset, since it stands in for a pipe of the drawing.
                If m_CanCutBack Then
                    Dim p0 As Pipe = CType(c.Owner, Pipe)
                    m_MaxAlpha = Math.PI - 2 * Math.Atan(m_Radius / p0.Length)

                    m_Pipe0 = TryCast(Activator.CreateInstance(Type.GetType("WeltaVex.Objects." & m_Owner.m_Table)), Pipe)
                    m_Pipe0.SetValue("gradient", m_Owner.m_Gradient)
                    m_Pipe0.Initialize(m_Owner.m_Family, m_Owner.m_Diameter.ToLower, m_Owner.m_System)
                    m_Pipe0.Fixed = m_Owner.IsFixed
                    m_Pipe0.CreateLine(p0(0).Point, p0(1).Point)
                    If m_Connection.Index = 0 Then
                        m_Pipe0(1).SetValue("Connected", p0(1).Connected.Value)
                        m_Pipe0(1).SetValue("ConnectedIndex", p0(1).ConnectedIndex)
                        m_Connection = m_Pipe0(0)
                        m_Pipe0(0).Disconnect(DrawingManager.Instance.Document)
                        m_ConnNum = 1
                        Dim s As PipeSystem = DirectCast(WrapperCache.Instance.Retrieve(DrawingManager.Instance.Document, p0(1).Connected, False), PipeSystem)
                        If Not s Is Nothing Then
                            s(p0(1).ConnectedIndex).Connect(m_Pipe0(1))
                            s.Modified(DrawingManager.Instance.Document)
                        End If

                    Else
                        m_Pipe0(0).SetValue("Connected", p0(0).Connected.Value)
                        m_Pipe0(0).SetValue("ConnectedIndex", p0(0).ConnectedIndex)
                        m_Connection = m_Pipe0(1)
                        m_Pipe0(1).Disconnect(DrawingManager.Instance.Document)
                        m_ConnNum = 0
                        Dim s As PipeSystem = DirectCast(WrapperCache.Instance.Retrieve(DrawingManager.Instance.Document, p0(0).Connected, False), PipeSystem)
                        If Not s Is Nothing Then
                            s(p0(0).ConnectedIndex).Connect(m_Pipe0(0))
                            s.Modified(DrawingManager.Instance.Document)
                        End If
                    End If
                    m_Pipe0Draw = True
                    p0.EraseWithoutConnections(DrawingManager.Instance.Document)
                Else
                    ' Free or non-cuttable start: m_Pipe0 is a hidden zero-length pipe at the
                    ' start point, with a twin when dual drawing is on.
                    m_Pipe0 = TryCast(Activator.CreateInstance(Type.GetType("WeltaVex.Objects." & m_Owner.m_Table)), Pipe)
                    m_Pipe0.SetValue("gradient", m_Owner.m_Gradient)
                    m_Pipe0.Initialize(m_Owner.m_Family, m_Owner.m_Diameter.ToLower, m_Owner.m_System)
                    m_Pipe0.Fixed = m_Owner.IsFixed
                    m_Pipe0.CreateLine(m_StartPoint, m_StartPoint)
                    m_Pipe0Draw = False

                    If m_DualDrawing Then
                        m_Pipe0Dual = TryCast(Activator.CreateInstance(Type.GetType("WeltaVex.Objects." & m_Owner.m_Table)), Pipe)
                        m_Pipe0Dual.SetValue("gradient", m_Owner.m_Gradient)
                        m_Pipe0Dual.Initialize(m_Owner.m_Family, m_Owner.m_Diameter.ToLower, m_DualSystem)
                        m_Pipe0Dual.Fixed = m_Owner.IsFixed
                        m_Pipe0Dual.CreateLine(m_StartPoint + m_DualOffset, m_StartPoint + m_DualOffset)
                    End If
                End If

                ' The arc is built at the origin with zero sweep, moved to the start point and
                ' given the two start turns from SetDrawStart; its roll and shift start at zero,
                ' and it stays hidden until a bend is laid out.
                m_Arc = TryCast(Activator.CreateInstance(Type.GetType("WeltaVex.Objects." & m_Owner.m_Table)), Pipe)
                m_Arc.SetValue("gradient", m_Owner.m_Gradient)
                m_Arc.Initialize(m_Owner.m_Family, m_Owner.m_Diameter.ToLower, m_Owner.m_System)
                m_Arc.CreateArc(New Point3d(0, 0, 0), m_Radius, 0)
                m_Arc.DisplaceArc(-m_StartPoint.GetVectorTo(New Point3d(0, 0, 0)))
                m_ArcPoint = m_StartPoint
                m_Arc.RotateArc(Math.PI + m_BaseAngle, m_BaseNormal, m_StartPoint)
                m_Arc.RotateArc(-m_ConnAngle, m_ConnNormal, m_StartPoint)
                m_ArcDraw = False
                m_ArcAngle = 0
                m_ArcDisplace = 0

                ' m_Pipe1, the leg from the arc end to the cursor, starts as a hidden zero-length
                ' pipe.
                m_Pipe1 = TryCast(Activator.CreateInstance(Type.GetType("WeltaVex.Objects." & m_Owner.m_Table)), Pipe)
                m_Pipe1.SetValue("gradient", m_Owner.m_Gradient)
                m_Pipe1.Initialize(m_Owner.m_Family, m_Owner.m_Diameter.ToLower, m_Owner.m_System)
                m_Pipe1.Fixed = m_Owner.IsFixed
                m_Pipe1.CreateLine(m_StartPoint, m_StartPoint)
                m_Pipe1Draw = False

                If m_DualDrawing Then
                    m_ArcDual = TryCast(Activator.CreateInstance(Type.GetType("WeltaVex.Objects." & m_Owner.m_Table)), Pipe)
                    m_ArcDual.SetValue("gradient", m_Owner.m_Gradient)
                    m_ArcDual.Initialize(m_Owner.m_Family, m_Owner.m_Diameter.ToLower, m_DualSystem)
                    m_ArcDual.CreateArc(New Point3d(0, 0, 0), m_Radius, 0)
                    m_ArcDual.DisplaceArc(-(m_StartPoint + m_DualOffset).GetVectorTo(New Point3d(0, 0, 0)))
                    m_ArcDual.RotateArc(Math.PI + m_BaseAngle, m_BaseNormal, m_StartPoint + m_DualOffset)
                    m_ArcDual.RotateArc(-m_ConnAngle, m_ConnNormal, m_StartPoint + m_DualOffset)
                    m_Pipe1Dual = TryCast(Activator.CreateInstance(Type.GetType("WeltaVex.Objects." & m_Owner.m_Table)), Pipe)
                    m_Pipe1Dual.SetValue("gradient", m_Owner.m_Gradient)
                    m_Pipe1Dual.Initialize(m_Owner.m_Family, m_Owner.m_Diameter.ToLower, m_DualSystem)
                    m_Pipe1Dual.Fixed = m_Owner.IsFixed
                    m_Pipe1Dual.CreateLine(m_StartPoint + m_DualOffset, m_StartPoint + m_DualOffset)
                End If

            End Sub

            ''' <summary>
            ''' ang is the angle between the start direction and the direction from the arc anchor
            ''' to the cursor P, p0 is the foot of P on the start axis, and maxLen is the tangent
            ''' length R*tan(ang/2) the arc needs. Example: R = 100 with P 141.42 from the anchor at
            ''' 45 degrees gives p0 100 along the axis and maxLen 41.42.
            ''' </summary>
            Protected Overrides Function Changed(ByVal P As Point3d, ByRef status As SamplerStatus) As Boolean
                m_Invalid = False
                status = SamplerStatus.OK
                Dim ang As Double = m_Connection.Vector.GetAngleTo(m_ArcPoint.GetVectorTo(P))
                Dim len As Double = m_ArcPoint.DistanceTo(P)
                Dim l1 As Double = len * Math.Cos(ang)
                Dim p0 As Point3d = m_ArcPoint + l1 * m_Connection.Vector
                Dim maxLen As Double = m_Radius / Math.Tan((Math.PI - ang) / 2)

                ' Without a cuttable pipe the run first extends straight: a cursor behind the
                ' start, or square to it, hides every piece and unlinks the start; otherwise
                ' m_Pipe0 runs from the start connection to p0.
                If Not m_CanCutBack Then
                    If (ang > Math.PI / 2 Or Round(m_Connection.Point.DistanceTo(p0)) = 0) Then
                        PlaceArc(True)
                        m_Pipe0Draw = False
                        m_ArcDraw = False
                        m_Pipe1Draw = False
                        m_Connection.Disconnect(DrawingManager.Instance.Document)
                        If m_DualDrawing AndAlso Not m_ConnectionDual Is Nothing Then
                            m_ConnectionDual.Disconnect(DrawingManager.Instance.Document)
                        End If
                    Else
                        PlaceArc(True)
                        m_ArcDraw = False
                        m_Pipe0Draw = True
                        m_Pipe0.Transform(m_Connection.Point, p0)
                        m_Connection.Connect(m_Pipe0(0))
                        m_ConnNum = 0
                        m_Pipe0(1).Disconnect(DrawingManager.Instance.Document)
                        m_Pipe1Draw = False

                        If m_DualDrawing Then
                            m_Pipe0Dual.Transform(m_Connection.Point + m_DualOffset, p0 + m_DualOffset)
                            If Not m_ConnectionDual Is Nothing Then
                                m_ConnectionDual.Connect(m_Pipe0Dual(0))
                            End If
                            m_Pipe0Dual(1).Disconnect(DrawingManager.Instance.Document)
                        End If

                    End If
                    ' Once an extension exists and the cursor is off the axis, the extension
                    ' becomes the cuttable pipe: the old start is kept for Store, m_Connection
                    ' moves to the extension's far end and the arc anchor follows, so later
                    ' samples bend on the extension.
                    If Not (Round(ang) = 0) And m_Pipe0Draw Then
                        m_MaxAlpha = Math.PI - 2 * Math.Atan(m_Radius / m_Pipe0.Length)

                        m_CanCutBack = True
                        m_SavedConnection = m_Connection
                        m_Connection = m_Pipe0(1)

                        m_Arc.DisplaceArc(m_ArcPoint.GetVectorTo(m_Connection.Point))

                        If m_DualDrawing Then
                            m_SavedConnectionDual = m_ConnectionDual
                            m_ConnectionDual = m_Pipe0Dual(1)
                            m_ArcDual.DisplaceArc(m_ArcPoint.GetVectorTo(m_Connection.Point))
                        End If

                        m_ArcPoint = m_Connection.Point
                    End If

                    Return True 'OK
                End If

                ' No room for a bend: the cursor is on the axis ahead or behind, closer than the
                ' tangent length, or the pipe has no length. Any earlier cut is given back first.
                If Round(ang) = 0 Or Round(ang - Math.PI) = 0 Or len < maxLen Or Round(m_Pipe0.Length) = 0 Then
                    If m_CanCutBack And Not m_CutLength = 0 Then
                        CutBack(m_Connection, -m_CutLength)

                        If m_DualDrawing AndAlso Not m_ConnectionDual Is Nothing Then
                            CutBack(m_ConnectionDual, -m_CutLength)
                        End If
                        m_CutLength = 0
                    End If

                    ' When the direction from p0 to the pipe's far end matches that end's vector,
                    ' the near end is moved to p0, stretching or shortening the pipe along its
                    ' axis, and the arc anchor moves with it; otherwise the bend is hidden and the
                    ' start unlinked.
                    If Round(p0.GetVectorTo(m_Pipe0(m_ConnNum).Point).GetAngleTo(m_Pipe0(m_ConnNum).Vector)) = 0 Then
                        PlaceArc(True)
                        m_ArcDraw = False
                        m_Pipe1Draw = False
                        m_Pipe1(0).Disconnect(DrawingManager.Instance.Document)
                        m_Pipe1(1).Disconnect(DrawingManager.Instance.Document)
                        If m_ConnNum = 0 Then
                            m_Pipe0.Transform(m_Pipe0(0).Point, p0)
                            m_Pipe0(1).Disconnect(DrawingManager.Instance.Document)
                        Else
                            m_Pipe0.Transform(p0, m_Pipe0(1).Point)
                            m_Pipe0(0).Disconnect(DrawingManager.Instance.Document)
                        End If
                        If (m_DualDrawing) Then
                            m_Pipe1Dual(0).Disconnect(DrawingManager.Instance.Document)
                            m_Pipe1Dual(1).Disconnect(DrawingManager.Instance.Document)
                            If m_ConnNum = 0 Then
                                m_Pipe0Dual.Transform(m_Pipe0Dual(0).Point, p0 + m_DualOffset)
                                m_Pipe0Dual(1).Disconnect(DrawingManager.Instance.Document)
                            Else
                                m_Pipe0Dual.Transform(p0 + m_DualOffset, m_Pipe0Dual(1).Point)
                                m_Pipe0Dual(0).Disconnect(DrawingManager.Instance.Document)
                            End If
                        End If

                        m_MaxAlpha = Math.PI - 2 * Math.Atan(m_Radius / m_Pipe0.Length)
                        m_Arc.DisplaceArc(m_ArcPoint.GetVectorTo(m_Connection.Point))
                        If (m_DualDrawing) Then
                            m_ArcDual.DisplaceArc(m_ArcPoint.GetVectorTo(m_Connection.Point))
                        End If

                        m_ArcPoint = m_Connection.Point
                    Else
                        PlaceArc(True)
                        m_ArcDraw = False
                        m_Pipe1Draw = False
                        m_Connection.Disconnect(DrawingManager.Instance.Document)
                    End If
                    Return True

                Else
                    ' A bend sharper than m_MaxAlpha would need more pipe than there is, so the
                    ' bend is hidden and the start unlinked, after giving back any cut.
                    If ang > m_MaxAlpha Then
                        If Not m_CutLength = 0 Then
                            CutBack(m_Connection, -m_CutLength)
                            If m_DualDrawing AndAlso Not m_ConnectionDual Is Nothing Then
                                CutBack(m_ConnectionDual, -m_CutLength)
                            End If
                            m_CutLength = 0
                        End If
                        m_Pipe1Draw = False
                        PlaceArc(True)
                        m_ArcDraw = False
                        m_Connection.Disconnect(DrawingManager.Instance.Document)
                        If m_DualDrawing AndAlso Not m_ConnectionDual Is Nothing Then
                            m_ConnectionDual.Disconnect(DrawingManager.Instance.Document)
                        End If
                    Else
                        ' Otherwise the old cut is given back, maxLen is cut from the start pipe,
                        ' and the arc's sweep is set to ang; the arc is shifted back by maxLen,
                        ' since m_ArcDisplace = -R*tan(ang/2), and rolled toward the cursor, then
                        ' linked to the start. In the 45 degree example the pipe loses 41.42, and
                        ' the arc, still anchored at the old point, starts exactly at the new pipe
                        ' end.
                        If Not m_CutLength = 0 Then
                            CutBack(m_Connection, -m_CutLength)
                            If m_DualDrawing AndAlso Not m_ConnectionDual Is Nothing Then
                                CutBack(m_ConnectionDual, -m_CutLength)
                            End If
                            m_CutLength = 0
                        End If
                        m_CutLength = maxLen
                        CutBack(m_Connection, m_CutLength)
                        If m_DualDrawing AndAlso Not m_ConnectionDual Is Nothing Then
                            CutBack(m_ConnectionDual, m_CutLength)
                        End If
                        PlaceArc(True)
                        m_Arc.ModifyArc(ang)
                        If (m_DualDrawing) Then
                            m_ArcDual.ModifyArc(ang)
                        End If
                        m_ArcDisplace = -m_Radius * Math.Tan(ang / 2)
                        m_ArcAngle = m_ConnNormal.GetAngleTo(P.GetVectorTo(p0), m_Connection.Vector)
                        PlaceArc(False)
                        m_ArcDraw = True
                        m_Arc(0).Connect(m_Connection)
                        If m_DualDrawing AndAlso Not m_ConnectionDual Is Nothing Then m_ArcDual(0).Connect(m_ConnectionDual)
                        ' A leg to the cursor is drawn only when the arc's end is more than 1e-7
                        ' from P; otherwise the arc end is left unlinked and is the run's end.
                        If m_Arc(1).Point.DistanceTo(P) > 0.0000001 Then
                            m_Pipe1Draw = True

                            m_Pipe1.Transform(m_Arc(1).Point, P)
                            m_Pipe1(0).Connect(m_Arc(1))
                            m_Pipe1(1).Disconnect(DrawingManager.Instance.Document)
                            If m_DualDrawing Then
                                m_Pipe1Dual.Transform(m_ArcDual(1).Point, P + m_DualOffset)
                                m_Pipe1Dual(0).Connect(m_ArcDual(1))
                                m_Pipe1Dual(1).Disconnect(DrawingManager.Instance.Document)
                            End If
                        Else
                            m_Arc(1).Disconnect(DrawingManager.Instance.Document)
                            If (m_DualDrawing) Then m_ArcDual(1).Disconnect(DrawingManager.Instance.Document)
                            m_Pipe1Draw = False
                        End If
                    End If

                    Return True
                End If

            End Function

            ''' <summary>
            ''' Saves or erases the arc and its twin by the arc flag after the base pieces, then
            ''' saves the owners of the starts that the extension replaced.
            ''' </summary>
            Public Overrides Sub Store()
                MyBase.Store()
                If m_ArcDraw AndAlso Not m_Arc Is Nothing Then
                    m_Arc.Modified(DrawingManager.Instance.Document)
                End If
                If Not m_ArcDraw AndAlso Not m_Arc Is Nothing Then
                    m_Arc.EraseWithoutConnections(DrawingManager.Instance.Document)
                End If

                If m_DualDrawing Then
                    If m_ArcDraw AndAlso Not m_ArcDual Is Nothing Then
                        m_ArcDual.Modified(DrawingManager.Instance.Document)
                    End If
                    If Not m_ArcDraw AndAlso Not m_ArcDual Is Nothing Then
                        m_ArcDual.EraseWithoutConnections(DrawingManager.Instance.Document)
                    End If
                End If

                If Not m_SavedConnection Is Nothing Then
                    m_SavedConnection.Owner.Modified(DrawingManager.Instance.Document)
                End If
                If Not m_SavedConnectionDual Is Nothing Then
                    m_SavedConnectionDual.Owner.Modified(DrawingManager.Instance.Document)
                End If
            End Sub

            ''' <summary>
            ''' End of the run: the leg to the cursor, else the arc end, else the base rule.
            ''' </summary>
            Public Overrides ReadOnly Property EndConnection() As PipeSystemConnection
                Get
                    If Not m_Invalid Then
                        If m_Pipe1Draw Then
                            Return m_Pipe1(1)
                        ElseIf m_ArcDraw Then
                            Return m_Arc(1)
                        End If
                    End If
                    Return MyBase.EndConnection
                End Get
            End Property

            ''' <summary>
            ''' While a bend is shown, the rubber band starts at the arc's start shifted by
            ''' m_ArcDisplace along that end's vector.
            ''' </summary>
            Public Overrides ReadOnly Property BasePoint() As Point3d
                Get
                    If m_ArcDraw Then
                        Return m_Arc(0).Point + m_ArcDisplace * m_Arc(0).Vector
                    Else
                        Return MyBase.BasePoint
                    End If

                End Get
            End Property

            Public Overrides Sub WorldDraw(ByVal draw As Autodesk.AutoCAD.GraphicsInterface.WorldDraw)
                MyBase.WorldDraw(draw)
                If Not m_Invalid Then
                    If Not m_Arc Is Nothing And m_ArcDraw Then
                        Using dbo As DBObject = WrapperCache.Instance.GetDBObject(DrawingManager.Instance.Document, m_Arc.Handle)
                            draw.Geometry.Draw(dbo)
                        End Using
                    End If
                    If m_DualDrawing AndAlso Not m_ArcDual Is Nothing And m_ArcDraw Then
                        Using dbo As DBObject = WrapperCache.Instance.GetDBObject(DrawingManager.Instance.Document, m_ArcDual.Handle)
                            draw.Geometry.Draw(dbo)
                        End Using
                    End If
                End If
            End Sub

            ''' <summary>
            ''' pi/60, that is 3 degrees: a flexible run whose end nearly faces a connection is
            ''' linked directly in EndDraw.
            ''' </summary>
            Protected Overrides Function ConnectDelta() As Double
                Return Math.PI / 60
            End Function

            ''' <summary>
            ''' No closing fitting for flexible runs; EndDraw can still link facing ends or insert a
            ''' tee.
            ''' </summary>
            Protected Overrides Function Connect(ByVal c As PipeSystemConnection, ByVal endc As PipeSystemConnection) As Boolean
                Return False
            End Function


            ''' <summary>
            ''' isBack undoes the stored shift and roll and zeroes them, while False applies them.
            ''' The shift runs along the same axis the roll turns about, so the two steps give the
            ''' same result in either order.
            ''' </summary>
            Private Sub PlaceArc(ByVal isBack As Boolean)
                If m_Arc Is Nothing Then Exit Sub
                If isBack Then
                    m_Arc.DisplaceArc(-m_ArcDisplace * m_Connection.Vector)
                    m_Arc.RotateArc(-m_ArcAngle, m_Connection.Vector, m_Connection.Point)
                    If (m_DualDrawing) Then
                        m_ArcDual.DisplaceArc(-m_ArcDisplace * m_Connection.Vector)
                        m_ArcDual.RotateArc(-m_ArcAngle, m_Connection.Vector, m_Connection.Point + m_DualOffset)
                    End If
                    m_ArcAngle = 0
                    m_ArcDisplace = 0
                Else
                    m_Arc.DisplaceArc(m_ArcDisplace * m_Connection.Vector)
                    m_Arc.RotateArc(m_ArcAngle, m_Connection.Vector, m_Connection.Point)
                    If (m_DualDrawing) Then
                        m_ArcDual.DisplaceArc(m_ArcDisplace * m_Connection.Vector)
                        m_ArcDual.RotateArc(m_ArcAngle, m_Connection.Vector, m_Connection.Point + m_DualOffset)
                    End If
                End If
            End Sub


            ''' <summary>
            ''' Looks up radiusmult in the table named by m_Table for the run's family and diameter;
            ''' returns 5 when there is no record or the field has no value.
            ''' </summary>
            Private Function GetRadiusMult() As Double
                Dim dt As WeltaVex.Database.Table = DatabaseManager.Instance(m_Owner.m_Table)
                Dim idx As WeltaVex.Database.Table.Index = dt.GetIndex("family_diameter", "family", "diameter")
                idx.SetFilter(m_Owner.m_Family, m_Owner.m_Diameter)
                If Not idx.FilterDataSet.RecordCount <= 0 AndAlso Not idx.FilterDataSet.Fields.FieldByName("radiusmult").Value Is Nothing Then
                    Return CDbl(idx.FilterDataSet.Fields.FieldByName("radiusmult").Value)
                End If
                Return 5
            End Function

        End Class

        ''' <summary>
        ''' Lays out pipe, elbow, pipe: m_Pipe0 along the start axis to the elbow, the elbow placed
        ''' so its turned leg heads toward the cursor, and m_Pipe1 from the elbow to the cursor.
        ''' Without a start connection or an elbow id, only the straight layout is possible. Without
        ''' dual drawing, a start pipe longer than the elbow's Length0 is replaced by a copy cut
        ''' back by that length.
        ''' </summary>
        Private Class ElbowSupporter
            Inherits Supporter

            Protected m_ElbowId As String
            Protected m_Elbow As Elbow
            Protected m_ElbowDual As Elbow
            Protected m_ElbowDraw As Boolean = False

            ''' <summary>
            ''' True when that cut-back succeeded.
            ''' </summary>
            Protected m_Cutted As Boolean = False
            ''' <summary>
            ''' Roll of the elbow about the start axis and its shift along it, both undone by
            ''' PlaceElbow(True).
            ''' </summary>
            Private m_ElbowAngle As Double
            Private m_ElbowDisplace As Double

            Public Sub New(ByVal Owner As PipeJig, ByVal e As String, ByVal DualDrawing As Boolean, ByVal DualOffset As Vector3d, ByVal DualSystem As Integer)
                MyBase.New(Owner, DualDrawing, DualOffset, DualSystem)
                m_ElbowId = e
            End Sub

            ''' <summary>
            ''' Undo shifts back and then rolls back, the reverse of applying; both rolls turn about
            ''' the elbow's own position along the start axis.
            ''' </summary>
            Private Sub PlaceElbow(ByVal isBack As Boolean)
                If m_Elbow Is Nothing Then Exit Sub
                If isBack Then
                    m_Elbow.Displace(-m_ElbowDisplace * m_Connection.Vector)
                    m_Elbow.Rotate(-m_ElbowAngle, m_Connection.Vector, m_Elbow.Position)
                    If (m_DualDrawing) Then
                        m_ElbowDual.Displace(-m_ElbowDisplace * m_Connection.Vector)
                        m_ElbowDual.Rotate(-m_ElbowAngle, m_Connection.Vector, m_ElbowDual.Position)
                    End If
                    m_ElbowAngle = 0
                    m_ElbowDisplace = 0
                Else
                    m_Elbow.Rotate(m_ElbowAngle, m_Connection.Vector, m_Elbow.Position)
                    m_Elbow.Displace(m_ElbowDisplace * m_Connection.Vector)
                    If (m_DualDrawing) Then
                        m_ElbowDual.Rotate(m_ElbowAngle, m_Connection.Vector, m_ElbowDual.Position)
                        m_ElbowDual.Displace(m_ElbowDisplace * m_Connection.Vector)
                    End If
                End If
            End Sub


            Protected Overrides Function Changed(ByVal P As Point3d, ByRef status As SamplerStatus) As Boolean
                status = SamplerStatus.OK
                m_Invalid = False
                Dim alpha As Double
                Dim beta As Double
                Dim ortP As Point3d
                Dim len As Double
                Dim proj As Double
                Dim distElb As Double
                Dim elbLen As Double
                Dim elbDisplace As Double
                Dim elbLen1 As Double
                ' beta is the angle between the start direction and the cursor, ortP is the
                ' cursor's foot on the start axis at distance proj, and distElb is the cursor's
                ' distance from the axis; elbLen = Length0*sin(angle) is the sideways offset the
                ' elbow's leg gives on its own.
                beta = m_Connection.Vector.GetAngleTo(m_Connection.Point.GetVectorTo(P))
                len = m_Connection.Point.DistanceTo(P)
                proj = len * Math.Cos(beta)
                ortP = m_Connection.Point + proj * m_Connection.Vector
                distElb = ortP.DistanceTo(P)
                elbLen = 0
                If Not m_Elbow Is Nothing Then elbLen = m_Elbow.Length0 * Math.Sin(m_Elbow.Angle * Math.PI / 180)

                ' Cursor too close to the axis for the elbow, or no elbow: behind the start the
                ' layout is invalid, while ahead a straight pipe runs to ortP, the cursor
                ' projected onto the axis.
                If m_Elbow Is Nothing Or distElb < elbLen Then
                    If beta > Math.PI / 2 Then
                        m_Invalid = True
                        m_Pipe0Draw = False
                        m_Pipe1Draw = False
                        If (m_ElbowDraw) Then PlaceElbow(True)
                        m_ElbowDraw = False
                        Return True
                    Else
                        m_Invalid = False
                        m_Pipe0Draw = True
                        m_Pipe1Draw = False
                        If (m_ElbowDraw) Then PlaceElbow(True)
                        m_ElbowDraw = False
                        m_Pipe0.Transform(m_Connection.Point, ortP)
                        m_Pipe0(0).Connect(m_Connection)
                        m_Pipe0(1).Disconnect(DrawingManager.Instance.Document)

                        If (m_DualDrawing) Then
                            m_Pipe0Dual.Transform(m_Connection.Point + m_DualOffset, ortP + m_DualOffset)
                            If (Not m_ConnectionDual Is Nothing) Then m_ConnectionDual.Connect(m_Pipe0Dual(0))
                            m_Pipe0Dual(1).Disconnect(DrawingManager.Instance.Document)
                        End If
                    End If
                    Return True
                End If

                'Kiszámítja az elbow szögének megfelelő bezárt szöget!
                alpha = m_Elbow.Angle * Math.PI / 180

                'Szemben a derékszögű háromszög Tan(bezárt szög) * befogó : szomszédos befogó)
                If alpha = Math.PI / 2 Then
                    ' At 90 degrees the elbow's corner sits right at the cursor's foot ortP.
                    elbDisplace = proj
                ElseIf alpha > Math.PI / 2 Then
                    elbDisplace = proj + distElb / Math.Tan(alpha)
                Else
                    ' For other angles the corner goes back from the foot by distElb/tan(alpha) so
                    ' the turned leg heads to the cursor. Example: 45 degree elbow, proj 500,
                    ' distElb 200 gives elbDisplace 300.
                    elbDisplace = proj - distElb / Math.Tan(alpha)
                End If

                elbLen1 = m_Elbow.Length1

                ' The corner must be at least the elbow's Length1 out from the start connection,
                ' with a 1e-7 allowance; nearer than that the layout is invalid.
                If elbDisplace < elbLen1 - 0.0000001 Then
                    m_Invalid = True
                    m_Pipe0Draw = False
                    m_Pipe1Draw = False
                    If (m_ElbowDraw) Then PlaceElbow(True)
                    m_ElbowDraw = False
                    Return True
                End If

                ' The previous placement is undone first, because PlaceElbow works relative to the
                ' current pose; the roll is the angle from m_ConnNormal to the direction from the
                ' cursor to its foot, measured about the start axis.
                If m_ElbowDraw Then PlaceElbow(True)
                m_ElbowDraw = True
                m_ElbowDisplace = elbDisplace
                m_ElbowAngle = m_ConnNormal.GetAngleTo(P.GetVectorTo(ortP), m_Connection.Vector)


                PlaceElbow(False)

                ' With the corner exactly Length1 out, the elbow links straight onto the start and
                ' m_Pipe0 hides; otherwise m_Pipe0 fills the gap up to the elbow's end 0.
                If Math.Abs(elbDisplace - elbLen1) < 0.0000001 Then
                    m_Pipe0Draw = False
                    m_Pipe1Draw = False
                    m_Elbow(0).Connect(m_Connection)
                    If (m_DualDrawing And Not m_ConnectionDual Is Nothing) Then m_ElbowDual(0).Connect(m_ConnectionDual)
                Else
                    m_Pipe0Draw = True
                    m_Pipe0.Transform(m_Connection.Point, m_Elbow(0).Point)
                    m_Pipe0(0).Connect(m_Connection)
                    m_Pipe0(1).Connect(m_Elbow(0))
                    If (m_DualDrawing) Then
                        m_Pipe0Dual.Transform(m_Connection.Point + m_DualOffset, m_Elbow(0).Point + m_DualOffset)
                        If (Not m_ConnectionDual Is Nothing) Then m_Pipe0Dual(0).Connect(m_ConnectionDual)
                        m_Pipe0Dual(1).Connect(m_ElbowDual(0))
                    End If

                    m_Pipe1Draw = False
                End If
                ' A leg to the cursor exists only when the cursor is farther from the axis than
                ' the elbow reaches; otherwise the elbow's end is the run's end.
                If (distElb > elbLen) Then
                    m_Pipe1Draw = True
                    m_Pipe1.Transform(m_Elbow(1).Point, P)
                    m_Pipe1(0).Connect(m_Elbow(1))
                    m_Pipe1(1).Disconnect(DrawingManager.Instance.Document)

                    If m_DualDrawing Then
                        m_Pipe1Dual.Transform(m_Elbow(1).Point + m_DualOffset, P + m_DualOffset)
                        m_Pipe1Dual(0).Connect(m_ElbowDual(1))
                        m_Pipe1Dual(1).Disconnect(DrawingManager.Instance.Document)
                    End If
                Else
                    m_Elbow(1).Disconnect(DrawingManager.Instance.Document)
                    If (m_DualDrawing) Then m_ElbowDual(1).Disconnect(DrawingManager.Instance.Document)
                End If

                Return True
            End Function

            ''' <summary>
            ''' After the base pieces, the elbow and its twin are saved or erased by the elbow flag.
            ''' </summary>
            Public Overrides Sub Store()
                MyBase.Store()
                If m_ElbowDraw AndAlso Not (m_Elbow Is Nothing) Then
                    m_Elbow.Modified(DrawingManager.Instance.Document)
                End If
                If Not m_ElbowDraw AndAlso Not (m_Elbow Is Nothing) Then
                    m_Elbow.EraseWithoutConnections(DrawingManager.Instance.Document)
                End If

                If m_DualDrawing Then
                    If m_ElbowDraw AndAlso Not (m_ElbowDual Is Nothing) Then
                        m_ElbowDual.Modified(DrawingManager.Instance.Document)
                    End If
                    If Not m_ElbowDraw AndAlso Not (m_ElbowDual Is Nothing) Then
                        m_ElbowDual.EraseWithoutConnections(DrawingManager.Instance.Document)
                    End If
                End If
            End Sub

            Public Overrides Sub SetDrawStart(ByVal c As PipeSystemConnection, ByVal p As Point3d)
                MyBase.SetDrawStart(c, p)
                ' m_Pipe0 and its twin start as zero-length pipes at the start; the elbow pieces
                ' are built only with a start connection and a non-empty elbow id.
                m_Pipe0 = TryCast(Activator.CreateInstance(Type.GetType("WeltaVex.Objects." & m_Owner.m_Table)), Pipe)
                m_Pipe0.SetValue("gradient", m_Owner.m_Gradient)
                m_Pipe0.SetValue("FixingMode", m_Owner.FixingMode)
                m_Pipe0.Initialize(m_Owner.m_Family, m_Owner.m_Diameter.ToLower, m_Owner.m_System)
                m_Pipe0.Fixed = m_Owner.IsFixed
                m_Pipe0.CreateLine(m_StartPoint, m_StartPoint)
                If m_DualDrawing Then
                    m_Pipe0Dual = TryCast(Activator.CreateInstance(Type.GetType("WeltaVex.Objects." & m_Owner.m_Table)), Pipe)
                    m_Pipe0Dual.SetValue("gradient", m_Owner.m_Gradient)
                    m_Pipe0Dual.SetValue("FixingMode", m_Owner.FixingMode)
                    m_Pipe0Dual.Initialize(m_Owner.m_Family, m_Owner.m_Diameter.ToLower, m_DualSystem)
                    m_Pipe0Dual.Fixed = m_Owner.IsFixed
                    m_Pipe0Dual.CreateLine(m_StartPoint + m_DualOffset, m_StartPoint + m_DualOffset)
                End If
                If Not c Is Nothing And Not m_ElbowId.Equals("") Then
                    m_Elbow = New Elbow
                    m_Elbow.Initialize(m_ElbowId)
                    m_Elbow.SetSystem(m_Pipe0.System)
                    m_Elbow.CreateObject(New Point3d(0, 0, 0))
                    m_Pipe1 = TryCast(Activator.CreateInstance(Type.GetType("WeltaVex.Objects." & m_Owner.m_Table)), Pipe)
                    m_Pipe1.SetValue("gradient", m_Owner.m_Gradient)
                    m_Pipe1.SetValue("FixingMode", m_Owner.FixingMode)
                    m_Pipe1.Initialize(m_Owner.m_Family, m_Owner.m_Diameter.ToLower, m_Owner.m_System)
                    m_Pipe1.Fixed = m_Owner.IsFixed
                    m_Pipe1.CreateLine(m_StartPoint, m_StartPoint)
                    If m_DualDrawing Then
                        m_ElbowDual = New Elbow
                        m_ElbowDual.Initialize(m_ElbowId)
                        m_ElbowDual.SetSystem(m_Pipe0Dual.System)
                        m_ElbowDual.CreateObject(New Point3d(0, 0, 0))
                        m_Pipe1Dual = TryCast(Activator.CreateInstance(Type.GetType("WeltaVex.Objects." & m_Owner.m_Table)), Pipe)
                        m_Pipe1Dual.SetValue("gradient", m_Owner.m_Gradient)
                        m_Pipe1Dual.SetValue("FixingMode", m_Owner.FixingMode)
                        m_Pipe1Dual.Initialize(m_Owner.m_Family, m_Owner.m_Diameter.ToLower, m_DualSystem)
                        m_Pipe1Dual.Fixed = m_Owner.IsFixed
                        m_Pipe1Dual.CreateLine(m_StartPoint + m_DualOffset, m_StartPoint + m_DualOffset)
                    End If

                    m_Cutted = False
                    ' Replacement as in FlexibleSupporter, also keeping a VacuumPipe's fixing
                    ' mode: the copy takes the far-end link, the far-side object is relinked and
                    ' saved, the original is erased, and the copy is cut back by Length0.
                    If (Not m_DualDrawing AndAlso m_Connection.Owner.GetType.IsSubclassOf(GetType(Pipe))) Then
                        Dim p0 As Pipe = DirectCast(m_Connection.Owner, Pipe)
                        If p0.Length > m_Elbow.Length0 Then
                            m_PipeReplacer = TryCast(Activator.CreateInstance(Type.GetType("WeltaVex.Objects." & m_Owner.m_Table)), Pipe)
                            m_PipeReplacer.SetValue("gradient", m_Owner.m_Gradient)
                            Dim vp As VacuumPipe = TryCast(p0, VacuumPipe)
                            If Not vp Is Nothing Then
                                m_PipeReplacer.SetValue("FixingMode", vp.FixingMode)
                            End If
                            m_PipeReplacer.Initialize(m_Owner.m_Family, m_Owner.m_Diameter.ToLower, m_Owner.m_System)
                            m_PipeReplacer.Fixed = m_Owner.IsFixed
                            m_PipeReplacer.CreateLine(p0(0).Point, p0(1).Point)
                            If m_Connection.Index = 0 Then
                                m_PipeReplacer(1).SetValue("Connected", p0(1).Connected.Value)
                                m_PipeReplacer(1).SetValue("ConnectedIndex", p0(1).ConnectedIndex)
                                m_Connection = m_PipeReplacer(0)
                                m_PipeReplacer(0).Disconnect(DrawingManager.Instance.Document)
                                Dim s As PipeSystem = DirectCast(WrapperCache.Instance.Retrieve(DrawingManager.Instance.Document, p0(1).Connected, False), PipeSystem)
                                If Not s Is Nothing Then
                                    s(p0(1).ConnectedIndex).Connect(m_PipeReplacer(1))
                                    s.Modified(DrawingManager.Instance.Document)
                                End If

                            Else
                                m_PipeReplacer(0).SetValue("Connected", p0(0).Connected.Value)
                                m_PipeReplacer(0).SetValue("ConnectedIndex", p0(0).ConnectedIndex)
                                m_Connection = m_PipeReplacer(1)
                                m_PipeReplacer(1).Disconnect(DrawingManager.Instance.Document)
                                Dim s As PipeSystem = DirectCast(WrapperCache.Instance.Retrieve(DrawingManager.Instance.Document, p0(0).Connected, False), PipeSystem)
                                If Not s Is Nothing Then
                                    s(p0(0).ConnectedIndex).Connect(m_PipeReplacer(0))
                                    s.Modified(DrawingManager.Instance.Document)
                                End If
                            End If
                            p0.EraseWithoutConnections(DrawingManager.Instance.Document)
                            m_Cutted = CutBack(m_Connection, m_Elbow.Length0)
                        End If
                    End If
                    ' The elbow is moved from the origin to the start connection, since the
                    ' negated vector to the origin is the vector from the origin to that point,
                    ' and turned to the start orientation; roll and shift reset, and it stays
                    ' hidden until Changed places it.
                    With m_Elbow
                        .Displace(-m_Connection.Point.GetVectorTo(New Point3d(0, 0, 0)))
                        .Rotate(Math.PI + m_BaseAngle, m_BaseNormal, m_Elbow.Position)
                        .Rotate(-m_ConnAngle, m_ConnNormal, .Position)
                        If m_DualDrawing Then
                            m_ElbowDual.Displace(-(m_Connection.Point + m_DualOffset).GetVectorTo(New Point3d(0, 0, 0)))
                            m_ElbowDual.Rotate(Math.PI + m_BaseAngle, m_BaseNormal, m_ElbowDual.Position)
                            m_ElbowDual.Rotate(-m_ConnAngle, m_ConnNormal, m_ElbowDual.Position)
                        End If
                        m_ElbowAngle = 0
                        m_ElbowDisplace = 0
                        m_ElbowDraw = False
                    End With
                End If
            End Sub

            ''' <summary>
            ''' While the elbow is shown, the rubber band starts at the elbow's position.
            ''' </summary>
            Public Overrides ReadOnly Property BasePoint() As Point3d
                Get
                    If m_ElbowDraw Then
                        Return m_Elbow.Position
                    Else
                        Return MyBase.BasePoint
                    End If
                End Get
            End Property

            ''' <summary>
            ''' End of the run: the leg to the cursor, else the elbow end, else m_Pipe0's end;
            ''' Nothing when invalid or nothing is shown.
            ''' </summary>
            Public Overrides ReadOnly Property EndConnection() As PipeSystemConnection
                Get
                    If Not m_Invalid Then
                        If m_Pipe1Draw Then
                            Return m_Pipe1(1)
                        ElseIf m_ElbowDraw Then
                            Return m_Elbow(1)
                        ElseIf m_Pipe0Draw Then
                            Return m_Pipe0(1)
                        End If
                    End If
                    Return Nothing
                End Get
            End Property


            Public Overrides Sub WorldDraw(ByVal draw As Autodesk.AutoCAD.GraphicsInterface.WorldDraw)
                MyBase.WorldDraw(draw)
                If Not m_Invalid Then
                    If Not m_Elbow Is Nothing And m_ElbowDraw Then
                        Using dbo As DBObject = WrapperCache.Instance.GetDBObject(DrawingManager.Instance.Document, m_Elbow.Handle)
                            draw.Geometry.Draw(dbo)
                        End Using
                    End If

                    If (m_DualDrawing) Then
                        If Not m_ElbowDual Is Nothing And m_ElbowDraw Then
                            Using dbo As DBObject = WrapperCache.Instance.GetDBObject(DrawingManager.Instance.Document, m_ElbowDual.Handle)
                                draw.Geometry.Draw(dbo)
                            End Using
                        End If
                    End If
                End If
            End Sub

            ''' <summary>
            ''' Closes a U-turn: the end-point connection c must face exactly against the start
            ''' direction, so their vectors sum to zero on the 1e-7 grid, and the start point must
            ''' lie on the plane built through c.Point from both vectors. The pipe behind c is cut
            ''' back by Length0; if it cannot be, m_Pipe0's end, the elbow and m_Pipe1 are pushed
            ''' Length0 along c's vector, provided all are shown and both pipes are longer. m_Pipe1
            ''' is then shortened by the same length, and a new elbow, turned without the extra half
            ''' turn and with the roll reversed, links c to the run's end before Store saves
            ''' everything.
            ''' </summary>
            Protected Overrides Function Connect(ByVal c As PipeSystemConnection, ByVal endc As PipeSystemConnection) As Boolean
                If (m_Elbow Is Nothing) Then Return False
                Dim EndConnectionVector As Vector3d = c.Vector + m_Connection.Vector
                Dim s As Plane = New Plane(c.Point, c.Vector, m_Connection.Vector)
                If Round(s.DistanceTo(m_Connection.Point)) = 0 Then
                    If Round(EndConnectionVector.X) = 0 And Round(EndConnectionVector.Y) = 0 And Round(EndConnectionVector.Z) = 0 Then
                        Dim cb = m_Elbow.Length0
                        If Not CutBack(c, cb) Then
                            If ((m_ElbowDraw And m_Pipe0Draw) AndAlso m_Pipe0.Length > cb) And m_Pipe1Draw And m_Pipe1.Length > cb Then
                                m_Pipe0.Transform(m_Pipe0(0).Point, m_Pipe0(1).Point + cb * c.Vector)
                                m_Elbow.Displace(cb * c.Vector)
                                m_Pipe1.Transform(m_Pipe1(0).Point + cb * c.Vector, m_Pipe1(1).Point + cb * c.Vector)
                            Else
                                Return False
                            End If
                        End If

                        CutBack(m_Pipe1(1), cb)

                        Dim e As New Elbow
                        e.Initialize(m_ElbowId)
                        e.SetSystem(m_Pipe0.System)
                        e.CreateObject(New Point3d(0, 0, 0))
                        e.Displace(-c.Point.GetVectorTo(New Point3d(0, 0, 0)))
                        e.Rotate(m_BaseAngle, m_BaseNormal, e.Position)
                        e.Rotate(-m_ConnAngle, m_ConnNormal, e.Position)
                        e.Rotate(-m_ElbowAngle, c.Vector, e.Position)
                        e.Displace(cb * c.Vector)
                        e(0).Connect(c)
                        e(1).Connect(endc)
                        c.Owner.Modified(DrawingManager.Instance.Document)
                        e.Modified(DrawingManager.Instance.Document)
                        Store()
                        Return True
                    End If
                End If
                Return False
            End Function

        End Class

        ''' <summary>
        ''' Like ElbowSupporter, but the bend is two copies of one elbow joined end to end and
        ''' treated as one fitting of twice the angle, whose corner is m_Position; its leg length
        ''' m_Length takes the place of the single elbow's lengths in the layout.
        ''' </summary>
        Private Class DoubleElbowSupporter
            Inherits Supporter

            Protected m_ElbowId As String
            Protected m_Elbow0 As Elbow
            Protected m_Elbow0Dual As Elbow
            Protected m_Elbow1 As Elbow
            Protected m_Elbow1Dual As Elbow
            ''' <summary>
            ''' Corner of the combined bend; it starts at the start connection and moves along the
            ''' start axis with the bend.
            ''' </summary>
            Protected m_Position As Point3d
            ''' <summary>
            ''' Twice the elbow angle, in degrees.
            ''' </summary>
            Protected m_Angle As Double
            ''' <summary>
            ''' Effective leg length of the pair: the elbow's Length0 plus the spacing between the
            ''' two elbows.
            ''' </summary>
            Protected m_Length As Double
            Protected m_ElbowDraw As Boolean = False
            Protected m_Cutted As Boolean = False
            Private m_ElbowAngle As Double
            Private m_ElbowDisplace As Double

            Public Sub New(ByVal Owner As PipeJig, ByVal e As String, ByVal DualDrawing As Boolean, ByVal DualOffset As Vector3d, ByVal DualSystem As Integer)
                MyBase.New(Owner, DualDrawing, DualOffset, DualSystem)
                m_ElbowId = e
            End Sub

            ''' <summary>
            ''' Unlike the single elbow, both elbows roll about m_Position; because m_Position only
            ''' moves along m_Connection.Vector, rolling before or after the shift uses the same
            ''' axis line.
            ''' </summary>
            Private Sub PlaceElbow(ByVal isBack As Boolean)
                If m_Elbow0 Is Nothing Then Exit Sub
                If isBack Then
                    m_Position -= m_ElbowDisplace * m_Connection.Vector
                    m_Elbow0.Displace(-m_ElbowDisplace * m_Connection.Vector)
                    m_Elbow0.Rotate(-m_ElbowAngle, m_Connection.Vector, m_Position)
                    m_Elbow1.Displace(-m_ElbowDisplace * m_Connection.Vector)
                    m_Elbow1.Rotate(-m_ElbowAngle, m_Connection.Vector, m_Position)
                    If (m_DualDrawing) Then
                        m_Elbow0Dual.Displace(-m_ElbowDisplace * m_Connection.Vector)
                        m_Elbow0Dual.Rotate(-m_ElbowAngle, m_Connection.Vector, m_Position + m_DualOffset)
                        m_Elbow1Dual.Displace(-m_ElbowDisplace * m_Connection.Vector)
                        m_Elbow1Dual.Rotate(-m_ElbowAngle, m_Connection.Vector, m_Position + m_DualOffset)
                    End If
                    m_ElbowAngle = 0
                    m_ElbowDisplace = 0
                Else
                    m_Position += m_ElbowDisplace * m_Connection.Vector
                    m_Elbow0.Rotate(m_ElbowAngle, m_Connection.Vector, m_Position)
                    m_Elbow0.Displace(m_ElbowDisplace * m_Connection.Vector)
                    m_Elbow1.Rotate(m_ElbowAngle, m_Connection.Vector, m_Position)
                    m_Elbow1.Displace(m_ElbowDisplace * m_Connection.Vector)
                    If (m_DualDrawing) Then
                        m_Elbow0Dual.Rotate(m_ElbowAngle, m_Connection.Vector, m_Position + m_DualOffset)
                        m_Elbow0Dual.Displace(m_ElbowDisplace * m_Connection.Vector)
                        m_Elbow1Dual.Rotate(m_ElbowAngle, m_Connection.Vector, m_Position + m_DualOffset)
                        m_Elbow1Dual.Displace(m_ElbowDisplace * m_Connection.Vector)
                    End If
                End If
            End Sub


            ''' <summary>
            ''' Same as ElbowSupporter.Changed with the pair's doubled angle and m_Length. Example:
            ''' 45 degree elbows with both lengths 50 give m_Length 120.71 and m_Angle 90, so elbLen
            ''' is 120.71, the corner sits at the cursor's foot, and it must be at least 120.71 out
            ''' from the start.
            ''' </summary>
            Protected Overrides Function Changed(ByVal P As Point3d, ByRef status As SamplerStatus) As Boolean
                status = SamplerStatus.OK
                m_Invalid = False
                Dim alpha As Double
                Dim beta As Double
                Dim ortP As Point3d
                Dim len As Double
                Dim proj As Double
                Dim distElb As Double
                Dim elbLen As Double
                Dim elbDisplace As Double
                Dim elbLen1 As Double
                beta = m_Connection.Vector.GetAngleTo(m_Connection.Point.GetVectorTo(P))
                len = m_Connection.Point.DistanceTo(P)
                proj = len * Math.Cos(beta)
                ortP = m_Connection.Point + proj * m_Connection.Vector
                distElb = ortP.DistanceTo(P)
                elbLen = 0
                If Not m_Elbow0 Is Nothing Then elbLen = m_Length * Math.Sin(m_Angle * Math.PI / 180)

                If m_Elbow0 Is Nothing Or distElb < elbLen Then
                    If beta > Math.PI / 2 Then
                        m_Invalid = True
                        m_Pipe0Draw = False
                        m_Pipe1Draw = False
                        If (m_ElbowDraw) Then PlaceElbow(True)
                        m_ElbowDraw = False
                        Return True
                    Else
                        m_Invalid = False
                        m_Pipe0Draw = True
                        m_Pipe1Draw = False
                        If (m_ElbowDraw) Then PlaceElbow(True)
                        m_ElbowDraw = False
                        m_Pipe0.Transform(m_Connection.Point, ortP)
                        m_Pipe0(0).Connect(m_Connection)
                        m_Pipe0(1).Disconnect(DrawingManager.Instance.Document)

                        If (m_DualDrawing) Then
                            m_Pipe0Dual.Transform(m_Connection.Point + m_DualOffset, ortP + m_DualOffset)
                            If (Not m_ConnectionDual Is Nothing) Then m_ConnectionDual.Connect(m_Pipe0Dual(0))
                            m_Pipe0Dual(1).Disconnect(DrawingManager.Instance.Document)
                        End If
                    End If
                    Return True
                End If

                'Kiszámítja az elbow szögének megfelelő bezárt szöget!
                alpha = m_Angle * Math.PI / 180

                'Szemben a derékszögű háromszög Tan(bezárt szög) * befogó : szomszédos befogó)
                If alpha = Math.PI / 2 Then
                    elbDisplace = proj
                ElseIf alpha > Math.PI / 2 Then
                    elbDisplace = proj + distElb / Math.Tan(alpha)
                Else
                    elbDisplace = proj - distElb / Math.Tan(alpha)
                End If

                elbLen1 = m_Length

                If elbDisplace < elbLen1 - 0.0000001 Then
                    m_Invalid = True
                    m_Pipe0Draw = False
                    m_Pipe1Draw = False
                    If (m_ElbowDraw) Then PlaceElbow(True)
                    m_ElbowDraw = False
                    Return True
                End If

                If m_ElbowDraw Then PlaceElbow(True)
                m_ElbowDraw = True
                m_ElbowDisplace = elbDisplace
                m_ElbowAngle = m_ConnNormal.GetAngleTo(P.GetVectorTo(ortP), m_Connection.Vector)


                PlaceElbow(False)

                ' m_Pipe0 ends on the first elbow's end 0, and the leg to the cursor starts at the
                ' second elbow's end 1.
                If Math.Abs(elbDisplace - elbLen1) < 0.0000001 Then
                    m_Pipe0Draw = False
                    m_Pipe1Draw = False
                    m_Elbow0(0).Connect(m_Connection)
                    If (m_DualDrawing And Not m_ConnectionDual Is Nothing) Then m_Elbow0Dual(0).Connect(m_ConnectionDual)
                Else
                    m_Pipe0Draw = True
                    m_Pipe0.Transform(m_Connection.Point, m_Elbow0(0).Point)
                    m_Pipe0(0).Connect(m_Connection)
                    m_Pipe0(1).Connect(m_Elbow0(0))
                    If (m_DualDrawing) Then
                        m_Pipe0Dual.Transform(m_Connection.Point + m_DualOffset, m_Elbow0(0).Point + m_DualOffset)
                        If (Not m_ConnectionDual Is Nothing) Then m_Pipe0Dual(0).Connect(m_ConnectionDual)
                        m_Pipe0Dual(1).Connect(m_Elbow0Dual(0))
                    End If

                    m_Pipe1Draw = False
                End If
                If (distElb > elbLen) Then
                    m_Pipe1Draw = True
                    m_Pipe1.Transform(m_Elbow1(1).Point, P)
                    m_Pipe1(0).Connect(m_Elbow1(1))
                    m_Pipe1(1).Disconnect(DrawingManager.Instance.Document)

                    If m_DualDrawing Then
                        m_Pipe1Dual.Transform(m_Elbow1(1).Point + m_DualOffset, P + m_DualOffset)
                        m_Pipe1Dual(0).Connect(m_Elbow1Dual(1))
                        m_Pipe1Dual(1).Disconnect(DrawingManager.Instance.Document)
                    End If
                Else
                    m_Elbow1(1).Disconnect(DrawingManager.Instance.Document)
                    If (m_DualDrawing) Then m_Elbow1Dual(1).Disconnect(DrawingManager.Instance.Document)
                End If

                Return True
            End Function

            ''' <summary>
            ''' After the base pieces, both elbows and their twins are saved or erased by the shared
            ''' elbow flag.
            ''' </summary>
            Public Overrides Sub Store()
                MyBase.Store()
                If m_ElbowDraw AndAlso Not (m_Elbow0 Is Nothing) Then
                    m_Elbow0.Modified(DrawingManager.Instance.Document)
                End If
                If m_ElbowDraw AndAlso Not (m_Elbow1 Is Nothing) Then
                    m_Elbow1.Modified(DrawingManager.Instance.Document)
                End If
                If Not m_ElbowDraw AndAlso Not (m_Elbow0 Is Nothing) Then
                    m_Elbow0.EraseWithoutConnections(DrawingManager.Instance.Document)
                End If
                If Not m_ElbowDraw AndAlso Not (m_Elbow1 Is Nothing) Then
                    m_Elbow1.EraseWithoutConnections(DrawingManager.Instance.Document)
                End If

                If m_DualDrawing Then
                    If m_ElbowDraw AndAlso Not (m_Elbow0Dual Is Nothing) Then
                        m_Elbow0Dual.Modified(DrawingManager.Instance.Document)
                    End If
                    If m_ElbowDraw AndAlso Not (m_Elbow1Dual Is Nothing) Then
                        m_Elbow1Dual.Modified(DrawingManager.Instance.Document)
                    End If
                    If Not m_ElbowDraw AndAlso Not (m_Elbow0Dual Is Nothing) Then
                        m_Elbow0Dual.EraseWithoutConnections(DrawingManager.Instance.Document)
                    End If
                    If Not m_ElbowDraw AndAlso Not (m_Elbow1Dual Is Nothing) Then
                        m_Elbow1Dual.EraseWithoutConnections(DrawingManager.Instance.Document)
                    End If
                End If
            End Sub

            Public Overrides Sub SetDrawStart(ByVal c As PipeSystemConnection, ByVal p As Point3d)
                MyBase.SetDrawStart(c, p)
                m_Pipe0 = TryCast(Activator.CreateInstance(Type.GetType("WeltaVex.Objects." & m_Owner.m_Table)), Pipe)
                m_Pipe0.SetValue("gradient", m_Owner.m_Gradient)
                m_Pipe0.Initialize(m_Owner.m_Family, m_Owner.m_Diameter.ToLower, m_Owner.m_System)
                m_Pipe0.Fixed = m_Owner.IsFixed
                m_Pipe0.CreateLine(m_StartPoint, m_StartPoint)
                If m_DualDrawing Then
                    m_Pipe0Dual = TryCast(Activator.CreateInstance(Type.GetType("WeltaVex.Objects." & m_Owner.m_Table)), Pipe)
                    m_Pipe0Dual.SetValue("gradient", m_Owner.m_Gradient)
                    m_Pipe0Dual.Initialize(m_Owner.m_Family, m_Owner.m_Diameter.ToLower, m_DualSystem)
                    m_Pipe0Dual.Fixed = m_Owner.IsFixed
                    m_Pipe0Dual.CreateLine(m_StartPoint + m_DualOffset, m_StartPoint + m_DualOffset)
                End If
                If Not c Is Nothing And Not m_ElbowId.Equals("") Then
                    m_Elbow0 = New Elbow
                    m_Elbow0.Initialize(m_ElbowId)
                    m_Elbow0.SetSystem(m_Pipe0.System)
                    m_Elbow0.CreateObject(New Point3d(0, 0, 0))
                    m_Elbow1 = New Elbow
                    m_Elbow1.Initialize(m_ElbowId)
                    m_Elbow1.SetSystem(m_Pipe0.System)
                    m_Elbow1.CreateObject(New Point3d(0, 0, 0))

                    ' The pair is built at the origin in the XY plane: distance = (Length0 +
                    ' Length1)/2/cos(angle); elbow0 is shifted along X by it, and elbow1 is turned
                    ' by minus the angle about Z and shifted by distance at (180 - 2*angle)
                    ' degrees. Example: 45 degree elbows with both lengths 50 give distance 70.71,
                    ' m_Length 120.71, m_Angle 90 and elbow1 shifted to (0, 70.71, 0).
                    m_Angle = 2 * m_Elbow0.Angle
                    Dim distance = (m_Elbow0.Length0 + m_Elbow1.Length1) / 2 / Math.Cos(m_Elbow0.Angle * Math.PI / 180)
                    m_Length = m_Elbow0.Length0 + distance
                    m_Position = New Point3d(0, 0, 0)
                    m_Elbow0.Displace(New Vector3d(distance, 0, 0))
                    m_Elbow1.Rotate(-m_Elbow0.Angle * Math.PI / 180, Vector3d.ZAxis, New Point3d(0, 0, 0))
                    Dim angElb1 = (180 - 2 * m_Elbow0.Angle) * Math.PI / 180
                    m_Elbow1.Displace(New Vector3d(distance * Math.Cos(angElb1), distance * Math.Sin(angElb1), 0))

                    ' The two elbows are linked to each other directly by handle and end index:
                    ' end 1 of the first to end 0 of the second, and back.
                    m_Elbow0(1).SetValue("Connected", m_Elbow1.Handle.Value)
                    m_Elbow0(1).SetValue("ConnectedIndex", CInt(0))
                    m_Elbow1(0).SetValue("Connected", m_Elbow0.Handle.Value)
                    m_Elbow1(0).SetValue("ConnectedIndex", CInt(1))

                    m_Pipe1 = TryCast(Activator.CreateInstance(Type.GetType("WeltaVex.Objects." & m_Owner.m_Table)), Pipe)
                    m_Pipe1.SetValue("gradient", m_Owner.m_Gradient)
                    m_Pipe1.Initialize(m_Owner.m_Family, m_Owner.m_Diameter.ToLower, m_Owner.m_System)
                    m_Pipe1.Fixed = m_Owner.IsFixed
                    m_Pipe1.CreateLine(m_StartPoint, m_StartPoint)
                    If m_DualDrawing Then
                        m_Elbow0Dual = New Elbow
                        m_Elbow0Dual.Initialize(m_ElbowId)
                        m_Elbow0Dual.SetSystem(m_Pipe0Dual.System)
                        m_Elbow0Dual.CreateObject(New Point3d(0, 0, 0))
                        m_Elbow1Dual = New Elbow
                        m_Elbow1Dual.Initialize(m_ElbowId)
                        m_Elbow1Dual.SetSystem(m_Pipe0Dual.System)
                        m_Elbow1Dual.CreateObject(New Point3d(0, 0, 0))
                        m_Elbow0Dual.Displace(New Vector3d(distance, 0, 0))
                        m_Elbow1Dual.Rotate(-m_Elbow0.Angle * Math.PI / 180, Vector3d.ZAxis, New Point3d(0, 0, 0))
                        m_Elbow1Dual.Displace(New Vector3d(distance * Math.Cos(angElb1), distance * Math.Sin(angElb1), 0))

                        m_Elbow0Dual(1).SetValue("Connected", m_Elbow1Dual.Handle.Value)
                        m_Elbow0Dual(1).SetValue("ConnectedIndex", CInt(0))
                        m_Elbow1Dual(0).SetValue("Connected", m_Elbow0Dual.Handle.Value)
                        m_Elbow1Dual(0).SetValue("ConnectedIndex", CInt(1))


                        m_Pipe1Dual = TryCast(Activator.CreateInstance(Type.GetType("WeltaVex.Objects." & m_Owner.m_Table)), Pipe)
                        m_Pipe1Dual.SetValue("gradient", m_Owner.m_Gradient)
                        m_Pipe1Dual.Initialize(m_Owner.m_Family, m_Owner.m_Diameter.ToLower, m_DualSystem)
                        m_Pipe1Dual.Fixed = m_Owner.IsFixed
                        m_Pipe1Dual.CreateLine(m_StartPoint + m_DualOffset, m_StartPoint + m_DualOffset)
                    End If

                    m_Cutted = False
                    ' Same replacement of a long enough start pipe as in ElbowSupporter, here cut
                    ' back by m_Length.
                    If (Not m_DualDrawing AndAlso m_Connection.Owner.GetType.IsSubclassOf(GetType(Pipe))) Then
                        Dim p0 As Pipe = DirectCast(m_Connection.Owner, Pipe)
                        If p0.Length > m_Length Then
                            m_PipeReplacer = TryCast(Activator.CreateInstance(Type.GetType("WeltaVex.Objects." & m_Owner.m_Table)), Pipe)
                            m_PipeReplacer.SetValue("gradient", m_Owner.m_Gradient)
                            m_PipeReplacer.Initialize(m_Owner.m_Family, m_Owner.m_Diameter.ToLower, m_Owner.m_System)
                            m_PipeReplacer.Fixed = m_Owner.IsFixed
                            m_PipeReplacer.CreateLine(p0(0).Point, p0(1).Point)
                            If m_Connection.Index = 0 Then
                                m_PipeReplacer(1).SetValue("Connected", p0(1).Connected.Value)
                                m_PipeReplacer(1).SetValue("ConnectedIndex", p0(1).ConnectedIndex)
                                m_Connection = m_PipeReplacer(0)
                                m_PipeReplacer(0).Disconnect(DrawingManager.Instance.Document)
                                Dim s As PipeSystem = DirectCast(WrapperCache.Instance.Retrieve(DrawingManager.Instance.Document, p0(1).Connected, False), PipeSystem)
                                If Not s Is Nothing Then
                                    s(p0(1).ConnectedIndex).Connect(m_PipeReplacer(1))
                                    s.Modified(DrawingManager.Instance.Document)
                                End If

                            Else
                                m_PipeReplacer(0).SetValue("Connected", p0(0).Connected.Value)
                                m_PipeReplacer(0).SetValue("ConnectedIndex", p0(0).ConnectedIndex)
                                m_Connection = m_PipeReplacer(1)
                                m_PipeReplacer(1).Disconnect(DrawingManager.Instance.Document)
                                Dim s As PipeSystem = DirectCast(WrapperCache.Instance.Retrieve(DrawingManager.Instance.Document, p0(0).Connected, False), PipeSystem)
                                If Not s Is Nothing Then
                                    s(p0(0).ConnectedIndex).Connect(m_PipeReplacer(0))
                                    s.Modified(DrawingManager.Instance.Document)
                                End If
                            End If
                            p0.EraseWithoutConnections(DrawingManager.Instance.Document)
                            m_Cutted = CutBack(m_Connection, m_Length)
                        End If
                    End If

                    With Me
                        ' m_Position becomes the start connection point, the origin plus the
                        ' vector to it; both elbows and their twins are moved there and turned
                        ' about it into the start orientation.
                        .m_Position = m_Position - m_Connection.Point.GetVectorTo(New Point3d(0, 0, 0))
                        With m_Elbow0
                            .Displace(-m_Connection.Point.GetVectorTo(New Point3d(0, 0, 0)))
                            .Rotate(Math.PI + m_BaseAngle, m_BaseNormal, m_Position)
                            .Rotate(-m_ConnAngle, m_ConnNormal, m_Position)
                        End With
                        With m_Elbow1
                            .Displace(-m_Connection.Point.GetVectorTo(New Point3d(0, 0, 0)))
                            .Rotate(Math.PI + m_BaseAngle, m_BaseNormal, m_Position)
                            .Rotate(-m_ConnAngle, m_ConnNormal, m_Position)
                        End With
                        If m_DualDrawing Then
                            With m_Elbow0Dual
                                .Displace(-(m_Connection.Point + m_DualOffset).GetVectorTo(New Point3d(0, 0, 0)))
                                .Rotate(Math.PI + m_BaseAngle, m_BaseNormal, m_Position + m_DualOffset)
                                .Rotate(-m_ConnAngle, m_ConnNormal, m_Position + m_DualOffset)
                            End With
                            With m_Elbow1Dual
                                .Displace(-(m_Connection.Point + m_DualOffset).GetVectorTo(New Point3d(0, 0, 0)))
                                .Rotate(Math.PI + m_BaseAngle, m_BaseNormal, m_Position + m_DualOffset)
                                .Rotate(-m_ConnAngle, m_ConnNormal, m_Position + m_DualOffset)
                            End With
                        End If

                    End With

                    m_ElbowAngle = 0
                    m_ElbowDisplace = 0
                    m_ElbowDraw = False
                End If
            End Sub

            ''' <summary>
            ''' While the bend is shown, the rubber band starts at the pair's corner.
            ''' </summary>
            Public Overrides ReadOnly Property BasePoint() As Point3d
                Get
                    If m_ElbowDraw Then
                        Return m_Position
                    Else
                        Return MyBase.BasePoint
                    End If
                End Get
            End Property

            ''' <summary>
            ''' End of the run: the leg to the cursor, else the second elbow's end, else m_Pipe0's
            ''' end; Nothing when invalid or nothing is shown.
            ''' </summary>
            Public Overrides ReadOnly Property EndConnection() As PipeSystemConnection
                Get
                    If Not m_Invalid Then
                        If m_Pipe1Draw Then
                            Return m_Pipe1(1)
                        ElseIf m_ElbowDraw Then
                            Return m_Elbow1(1)
                        ElseIf m_Pipe0Draw Then
                            Return m_Pipe0(1)
                        End If
                    End If
                    Return Nothing
                End Get
            End Property


            Public Overrides Sub WorldDraw(ByVal draw As Autodesk.AutoCAD.GraphicsInterface.WorldDraw)
                MyBase.WorldDraw(draw)
                If Not m_Invalid Then
                    If Not m_Elbow0 Is Nothing And m_ElbowDraw Then
                        Using dbo As DBObject = WrapperCache.Instance.GetDBObject(DrawingManager.Instance.Document, m_Elbow0.Handle)
                            draw.Geometry.Draw(dbo)
                        End Using
                        Using dbo As DBObject = WrapperCache.Instance.GetDBObject(DrawingManager.Instance.Document, m_Elbow1.Handle)
                            draw.Geometry.Draw(dbo)
                        End Using
                    End If

                    If (m_DualDrawing) Then
                        If Not m_Elbow0Dual Is Nothing And m_ElbowDraw Then
                            Using dbo As DBObject = WrapperCache.Instance.GetDBObject(DrawingManager.Instance.Document, m_Elbow0Dual.Handle)
                                draw.Geometry.Draw(dbo)
                            End Using
                            Using dbo As DBObject = WrapperCache.Instance.GetDBObject(DrawingManager.Instance.Document, m_Elbow1Dual.Handle)
                                draw.Geometry.Draw(dbo)
                            End Using
                        End If
                    End If
                End If
            End Sub

            ''' <summary>
            ''' Same U-turn join as ElbowSupporter.Connect, using m_Length as the cut length and
            ''' moving m_Position with the pushed pieces; the closing fitting is one elbow of
            ''' m_ElbowId.
            ''' </summary>
            Protected Overrides Function Connect(ByVal c As PipeSystemConnection, ByVal endc As PipeSystemConnection) As Boolean
                If (m_Elbow0 Is Nothing) Then Return False
                Dim EndConnectionVector As Vector3d = c.Vector + m_Connection.Vector
                Dim s As Plane = New Plane(c.Point, c.Vector, m_Connection.Vector)
                If Round(s.DistanceTo(m_Connection.Point)) = 0 Then
                    If Round(EndConnectionVector.X) = 0 And Round(EndConnectionVector.Y) = 0 And Round(EndConnectionVector.Z) = 0 Then
                        Dim cb = m_Length
                        If Not CutBack(c, cb) Then
                            If ((m_ElbowDraw And m_Pipe0Draw) AndAlso m_Pipe0.Length > cb) And m_Pipe1Draw And m_Pipe1.Length > cb Then
                                m_Pipe0.Transform(m_Pipe0(0).Point, m_Pipe0(1).Point + cb * c.Vector)
                                m_Position += cb * c.Vector
                                m_Elbow0.Displace(cb * c.Vector)
                                m_Elbow1.Displace(cb * c.Vector)
                                m_Pipe1.Transform(m_Pipe1(0).Point + cb * c.Vector, m_Pipe1(1).Point + cb * c.Vector)
                            Else
                                Return False
                            End If
                        End If

                        CutBack(m_Pipe1(1), cb)

                        Dim e As New Elbow
                        e.Initialize(m_ElbowId)
                        e.SetSystem(m_Pipe0.System)
                        e.CreateObject(New Point3d(0, 0, 0))
                        e.Displace(-c.Point.GetVectorTo(New Point3d(0, 0, 0)))
                        e.Rotate(m_BaseAngle, m_BaseNormal, e.Position)
                        e.Rotate(-m_ConnAngle, m_ConnNormal, e.Position)
                        e.Rotate(-m_ElbowAngle, c.Vector, e.Position)
                        e.Displace(cb * c.Vector)
                        e(0).Connect(c)
                        e(1).Connect(endc)
                        c.Owner.Modified(DrawingManager.Instance.Document)
                        e.Modified(DrawingManager.Instance.Document)
                        Store()
                        Return True
                    End If
                End If
                Return False
            End Function

        End Class


    End Class
End Namespace
