' Places an equipment or fitting block interactively and carries every fitting registered through
' AddConnected along with it. Before each drag the caller picks a Mode through one of the SetDraw
' methods. Sampler then moves the object to the cursor, turns it about Z, flips it by half a turn,
' rolls it about a pipe connection, or uses a FittingPlacer to snap it onto the connection choice
' whose cursor sector holds the angle. FittingPlacer works on the same object and keeps its own
' record of the applied choice. WorldDraw previews the result, Store marks the touched objects
' modified, and Connect joins the chosen connection.
Imports Autodesk.AutoCAD.Geometry
Imports WeltaVex.Objects

Namespace Drawing
    ''' <summary>
    ''' Keeps the fitting's transform in step with one chosen ConnData. ApplyConnData always undoes
    ''' the previous entry's displacement and rotations before applying the new one, so m_ConnData
    ''' must match exactly what has been applied to the fitting.
    ''' </summary>
    Public Class FittingPlacer
        ''' <summary>
        ''' milyen unit adatok vannak
        ''' </summary>
        Private m_ConnDatas As List(Of ConnData)
        ''' <summary>
        ''' jelenleg beállított unit adat
        ''' </summary>
        Private m_ConnData As ConnData

        ''' <summary>
        ''' elhelyezendő fitting
        ''' </summary>
        Private m_Fitting As Fitting
        ''' <summary>
        ''' csatlakozó svszcsat.
        ''' </summary>
        Private m_Connection As PipeSystemConnection
        ''' <summary>
        ''' kezdeti pozíció, beforgatás előtt
        ''' </summary>
        Private m_BaseAngle As Double
        ''' <summary>
        ''' kezdeti normál
        ''' </summary>
        Private m_BaseNormal As Vector3d
        ''' <summary>
        ''' kezdeti csatlakozási pozíció
        ''' </summary>
        Private m_ConnAngle As Double
        ''' <summary>
        ''' csatlakozási normál
        ''' </summary>
        Private m_ConnNormal As Vector3d

        ''' <summary>
        ''' Moves the fitting onto c and lists each of its connections that can connect to c. The
        ''' connection vector is split into a turn about Z (base) and a tilt out of the XY plane.
        ''' Each entry takes the cursor directions nearer to where the fitting's other connections
        ''' then point than to any other entry's.
        ''' </summary>
        Public Sub New(fitting As Fitting, c As PipeSystemConnection)
            m_Fitting = fitting
            m_Connection = c
            m_ConnDatas = New List(Of ConnData)
            ' Moves the fitting so its Position lands on the connection point; every later
            ' rotation in this class pivots about that Position.
            fitting.Displace(fitting.Position.GetVectorTo(c.Point))
            ' The horizontal part of the connection vector. A vertical connection has none, so the
            ' X axis is used instead, which gives a base angle of zero.
            Dim flat As New Vector3d(c.Vector.X, c.Vector.Y, 0)
            If flat.IsZeroLength() Then flat = Vector3d.XAxis
            m_BaseNormal = Vector3d.ZAxis
            ' The turn about Z from the X axis to the horizontal direction, in 0 to 2π; for a
            ' connection vector (0,1,1) it is π/2.
            m_BaseAngle = Vector3d.XAxis.GetAngleTo(flat, Vector3d.ZAxis)
            ' The axis perpendicular to both the horizontal direction and Z. The angle about it
            ' from the connection vector down to the horizontal is the tilt that ApplyConnData
            ' removes and restores. For (0,1,1), flat is (0,1,0), the axis is (1,0,0) and the tilt
            ' comes out as 7π/4.
            m_ConnNormal = flat.CrossProduct(Vector3d.ZAxis).GetNormal()
            m_ConnAngle = c.Vector.GetAngleTo(flat, m_ConnNormal)
            For i As Integer = 0 To fitting.ConnectionCount - 1
                Dim fc As FittingConnection = TryCast(fitting(i), FittingConnection)
                ' Only fitting connections that the pipe-system connection accepts become entries.
                ' Entries keep the order of the fitting's connections, and ToConnection indexes
                ' them in that order.
                If fc Is Nothing OrElse Not c.CanConnect(fitting, fc, False, True) Then Continue For
                ' Sums unit vectors for every other connection's angle relative to this one,
                ' shifted by π, giving the direction the rest of the fitting points when this
                ' connection is chosen. For an elbow with connections at 0° and 90°, choosing 0°
                ' gives a=3π/2 and o=3π/2, and choosing 90° gives o=π/2.
                Dim outlet As New Vector3d(0, 0, 0)
                For k As Integer = 0 To fitting.ConnectionCount - 1
                    Dim a As Double = (CType(fitting(k), FittingConnection).Angle - fc.Angle) * Math.PI / 180 + Math.PI
                    If k <> i Then outlet += New Vector3d(Math.Cos(a), Math.Sin(a), 0)
                Next
                ' Connections that cancel out, such as two opposite outlets, give a zero sum, so
                ' the direction falls back to 0.
                Dim o As Double = If(outlet.IsZeroLength(), 0, Vector3d.XAxis.GetAngleTo(outlet, Vector3d.ZAxis))
                ' Angle is converted from degrees to radians. StartAngle and EndAngle hold the
                ' outlet direction only until the sector pass below replaces them.
                m_ConnDatas.Add(New ConnData With {.Angle = fc.Angle * Math.PI / 180, .Distance = fc.Distance, .Connection = fc, .StartAngle = o, .EndAngle = o})
            Next
            ' Sorting by outlet direction lets each sector be bounded by the midpoints to its
            ' circular neighbours. The sorted list holds the same objects as m_ConnDatas, so the
            ' bounds land in the stored entries without reordering them.
            Dim sorted As List(Of ConnData) = m_ConnDatas.OrderBy(Function(d) d.StartAngle).ToList()
            Dim outs As List(Of Double) = sorted.Select(Function(d) d.StartAngle).ToList()
            Dim n As Integer = sorted.Count
            For i As Integer = 0 To n - 1
                ' The first entry's previous neighbour and the last entry's next neighbour wrap
                ' around the circle, so 2π is subtracted or added to keep them on the correct
                ' side.
                Dim prev As Double = outs((i + n - 1) Mod n) - If(i = 0, 2 * Math.PI, 0)
                Dim nxt As Double = outs((i + 1) Mod n) + If(i = n - 1, 2 * Math.PI, 0)
                ' For outlets 0 and π, the first entry gets Start=3π/2 and End=π/2, a sector
                ' crossing zero with End below Start, and the second gets Start=π/2 and End=3π/2.
                ' Adding 2π before Mod keeps negative midpoints in range, since VB Mod keeps the
                ' sign of the dividend.
                sorted(i).StartAngle = ((prev + outs(i)) / 2 + 2 * Math.PI) Mod (2 * Math.PI)
                sorted(i).EndAngle = ((outs(i) + nxt) / 2 + 2 * Math.PI) Mod (2 * Math.PI)
                ' A single entry owns the whole circle. With no entries the loop is skipped and
                ' ToAngle finds nothing.
                If n = 1 Then sorted(i).StartAngle = 0 : sorted(i).EndAngle = 2 * Math.PI
            Next
        End Sub

        ''' <summary>
        ''' Applies the entry at the given index; out-of-range indexes are ignored.
        ''' </summary>
        Public Sub ToConnection(ind As Integer)
            If 0 <= ind And ind < m_connDatas.Count Then
                ApplyConnData(m_ConnDatas(ind))
            End If
        End Sub

        ''' <summary>
        ''' Rolls the fitting about the pipe connection's axis through its Position. The angle is
        ''' negated, the same sign the jig's ConnectionAngle mode uses.
        ''' </summary>
        Public Sub Rotate(angle As Double)
            m_Fitting.Rotate(-angle, m_Connection.Vector, m_Fitting.Position)
        End Sub

        ''' <summary>
        ''' Joins the pipe-system connection to the fitting connection of the applied entry; nothing
        ''' happens until an entry has been applied.
        ''' </summary>
        Public Sub Connect()
            If Not m_Connection Is Nothing And Not m_ConnData Is Nothing Then
                m_Connection.Connect(m_ConnData.Connection)
            End If
        End Sub

        Friend Sub ApplyConnData(cd As ConnData)
            ' ConnData does not override Equals, so this is a reference comparison. Re-applying
            ' the same entry does nothing, so repeated cursor samples inside one sector don't redo
            ' the transforms.
            If cd.Equals(m_ConnData) Then Return
            ' Undoes the previous entry in the reverse order of the apply steps below: tilt back,
            ' turn back about Z, then move back along the connection vector.
            If Not m_ConnData Is Nothing Then
                m_Fitting.Rotate(m_ConnAngle, m_ConnNormal, m_Fitting.Position)
                m_Fitting.Rotate(m_ConnData.Angle - Math.PI - m_BaseAngle, m_BaseNormal, m_Fitting.Position)
                m_Fitting.Displace(-m_ConnData.Distance * m_Connection.Vector)
            End If
            m_ConnData = cd
            ' Moves out along the connection vector by the entry's distance. It then turns about Z
            ' by π plus the base angle minus the entry's angle, so a direction at the entry's
            ' angle ends at base angle plus π, and finally applies the tilt.
            m_Fitting.Displace(m_connData.Distance * m_Connection.Vector)
            m_Fitting.Rotate(Math.PI + m_BaseAngle - m_ConnData.Angle, m_BaseNormal, m_Fitting.Position)
            m_Fitting.Rotate(-m_ConnAngle, m_ConnNormal, m_Fitting.Position)
        End Sub

        ''' <summary>
        ''' Maps a cursor angle to the entry whose sector contains it and applies that entry. The
        ''' cursor is measured from the base angle and wrapped into 0 to 2π: with base π/2 and
        ''' cursor π/4, b is 7π/4.
        ''' </summary>
        Friend Function ToAngle(a As Double) As Autodesk.AutoCAD.EditorInput.SamplerStatus
            Dim b As Double = a - m_BaseAngle
            If b > 2 * Math.PI Then b -= 2 * Math.PI
            If b < 0 Then b += 2 * Math.PI
            If b > 2 * Math.PI Then b -= 2 * Math.PI
            ' If no sector matches, as with no entries, the loop ends without a Return and the
            ' function yields the default SamplerStatus value.
            For Each c As ConnData In ConnDatas
                ' A normal sector needs Start≤b<End. A sector crossing zero (End<Start) accepts
                ' b≥Start or b<End. With sectors (3π/2, π/2) and (π/2, 3π/2), b=7π/4 selects the
                ' first.
                If (c.StartAngle <= b Or c.EndAngle < c.StartAngle And 0 <= b And b < c.EndAngle) _
                    And (b < c.EndAngle Or c.EndAngle < c.StartAngle And c.StartAngle <= b And b < 2 * Math.PI) Then
                    ApplyConnData(c)
                    Return Autodesk.AutoCAD.EditorInput.SamplerStatus.OK
                End If
            Next
        End Function

        ''' <summary>
        ''' Returns the live list, so callers see the sector bounds set by the constructor and share
        ''' the same entry objects.
        ''' </summary>
        Public ReadOnly Property ConnDatas As List(Of ConnData)
            Get
                Return m_ConnDatas
            End Get
        End Property

        ''' <summary>
        ''' The entry currently applied to the fitting, or Nothing before the first one.
        ''' </summary>
        Public ReadOnly Property ConnData As ConnData
            Get
                Return m_ConnData
            End Get
        End Property
    End Class

    ''' <summary>
    ''' One placement choice: the fitting connection's angle in radians and its distance, plus a
    ''' cursor sector from StartAngle to EndAngle in radians, where EndAngle below StartAngle means
    ''' the sector crosses zero.
    ''' </summary>
    Public Class ConnData
        Public Property Angle As Double
        Public Property Distance As Double
        Public Property StartAngle As Double
        Public Property EndAngle As Double
        Public Property Connection As FittingConnection
    End Class

    ''' <summary>
    ''' Every transformation is applied relative to the current state, so the stored angles m_Angle,
    ''' m_XAngle, m_YAngle and m_InsAngle must match what has already been applied to the object.
    ''' </summary>
    Public Class EQFittingJig
        Inherits Autodesk.AutoCAD.EditorInput.DrawJig
        ''' <summary>
        ''' Fitting != Equipment
        ''' </summary>
        Public Enum DrawType
            Equipment
            Fitting
        End Enum

        ''' <summary>
        ''' Set by the SetDraw methods; each value selects one branch of Sampler.
        ''' </summary>
        Public Enum Mode
            Point
            Angle
            InsertableDirection
            ConnectionPlainAngle
            ConnectionAngle
        End Enum

        ''' <summary>
        ''' World units per screen pixel, refreshed by ViewportDraw and used to keep the axis lines
        ''' a fixed length on screen.
        ''' </summary>
        Private m_Norm As Double

        ''' <summary>
        ''' rajzolandó objektum
        ''' </summary>
        Private m_Object As NonPipe

        ''' <summary>
        ''' Fittings that follow every move and rotation of m_Object; filled through AddConnected.
        ''' </summary>
        Private m_ConnectedFittings As List(Of Fitting)

        ''' <summary>
        ''' aktuális rajzolási mód
        ''' </summary>
        Private m_Mode As Mode

        ''' <summary>
        ''' The last cursor point from Point mode, also used as the base point of the
        ''' InsertableDirection and ConnectionPlainAngle prompts.
        ''' </summary>
        Private m_Point As Point3d
        ''' <summary>
        ''' rajzolási szög
        ''' </summary>
        Private m_Angle As Double

        ''' <summary>
        ''' Created by SetDrawConnectionPlainAngle; ConnDatas, Connect and ApplyConnData depend on
        ''' it.
        ''' </summary>
        Private m_FittingPlacer As FittingPlacer

        Private m_Connection As PipeSystemConnection

        ''' <summary>
        ''' Current tilts about the world X and Y axes, in degrees, used to turn each new setting
        ''' into a relative rotation.
        ''' </summary>
        Private m_XAngle As Double
        Private m_YAngle As Double

        Public Sub New(type As DrawType, obj As NonPipe)
            m_Object = obj
            ' Starts with no connected fittings and every angle at zero.
            m_ConnectedFittings = New List(Of Fitting)
        End Sub

        ''' <summary>
        ''' Marks the connected fittings, the object and the owner of the last pipe-system
        ''' connection as modified in the current document. The owner is skipped when no connection
        ''' was set.
        ''' </summary>
        Public Sub Store()
            For Each f As Fitting In m_ConnectedFittings
                f.Modified(DrawingManager.Instance.Document)
            Next
            If Not m_Object Is Nothing Then m_Object.Modified(DrawingManager.Instance.Document)
            If Not m_Connection Is Nothing AndAlso Not m_Connection.Owner Is Nothing Then
                m_Connection.Owner.Modified(DrawingManager.Instance.Document)
            End If
        End Sub

        Public Sub SetXAngle(XAngle As Double)
            Call DrawingManager.Instance.CheckDrawing()
            Dim a As Double
            If Not m_Object Is Nothing AndAlso XAngle <> m_XAngle Then
                ' Degrees come in and radians are applied: going from 30 to 45 rotates by π/12
                ' about the world X axis through the object's position. Fittings pivot about the
                ' same point, so the group stays rigid; an unchanged value or a missing object
                ' does nothing.
                a = Math.PI * (XAngle - m_XAngle) / 180
                m_Object.Rotate(a, Vector3d.XAxis, m_Object.Position)
                For Each f As Fitting In m_ConnectedFittings
                    f.Rotate(a, Vector3d.XAxis, m_Object.Position)
                Next
                m_XAngle = XAngle
            End If
        End Sub

        Public Sub SetYAngle(YAngle As Double)
            Call DrawingManager.Instance.CheckDrawing()
            Dim a As Double
            If Not m_Object Is Nothing AndAlso YAngle <> m_YAngle Then
                ' The same relative step as SetXAngle, about the world Y axis.
                a = Math.PI * (YAngle - m_YAngle) / 180
                m_Object.Rotate(a, Vector3d.YAxis, m_Object.Position)
                For Each f As Fitting In m_ConnectedFittings
                    f.Rotate(a, Vector3d.YAxis, m_Object.Position)
                Next
                m_YAngle = YAngle
            End If
        End Sub

        Public Sub ResetTransformations()
            ' Y is undone before X, which exactly inverts the case where X was set before Y.
            ' Rotations about fixed axes don't commute, so other call sequences may not restore
            ' the original attitude.
            Call SetYAngle(0)
            Call SetXAngle(0)
        End Sub

        Public ReadOnly Property DrawMode As Mode
            Get
                Return m_Mode
            End Get
        End Property

        Public ReadOnly Property [Object] As NonPipe
            Get
                Return m_Object
            End Get
        End Property

        Public ReadOnly Property ConnDatas As List(Of ConnData)
            Get
                ' Fails with a null reference if read before SetDrawConnectionPlainAngle, since
                ' the placer exists only after that call.
                Return m_FittingPlacer.ConnDatas
            End Get
        End Property

        ''' <summary>
        ''' pozíció beállítása
        ''' </summary>
        Public Sub SetDrawPoint()
            m_Mode = Mode.Point
        End Sub

        ''' <summary>
        ''' Norma iránya beállítása
        ''' </summary>
        Public Sub SetDrawAngle(elevation As Double)
            Dim v As Vector3d
            Dim f As Fitting
            ' A nonzero elevation moves the object and its fittings vertically so the object's Z
            ' equals the elevation, while zero leaves the height as it is; from Z=2 with elevation
            ' 5 the vector is (0,0,3).
            If Not elevation = 0 Then
                v = m_Object.Position.GetVectorTo(New Point3d(m_Object.Position.X, m_Object.Position.Y, elevation))
                m_Object.Displace(v)
                For Each f In m_connectedFittings
                    f.Displace(v)
                Next
            End If
            m_Mode = Mode.Angle
        End Sub

        ''' <summary>
        ''' Illeszkedő felület beállítása
        ''' </summary>
        Public Sub SetDrawConnectionPlainAngle(c As PipeSystemConnection)
            m_Mode = Mode.ConnectionPlainAngle
            m_Connection = c
            ' The placer moves the object onto the connection at once. m_Angle becomes NaN so the
            ' first cursor angle always counts as a change.
            m_FittingPlacer = New FittingPlacer(m_Object, c)
            m_Angle = Double.NaN
        End Sub

        ''' <summary>
        ''' The direction about Z, in radians, that the object's first connection points in the XY
        ''' plane; it flips by π each time the cursor crosses to the opposite half-plane.
        ''' </summary>
        Private m_InsAngle As Double
        Public Sub SetDrawInsertableDirection()
            m_Mode = Mode.InsertableDirection
            m_Angle = 0
            Dim vect As Vector3d = m_Object(0).Vector
            ' függőleges
            If Math.Round(vect.X / 0.0000001, 0) * 0.0000001 = 0 And Math.Round(vect.Y / 0.0000001, 0) * 0.0000001 = 0 Then
                If vect.Z < 0 Then
                    m_InsAngle = 0
                Else
                    m_InsAngle = Math.PI
                End If
            Else
                m_InsAngle = Vector3d.XAxis.GetAngleTo(New Vector3d(vect.X, vect.Y, 0), Vector3d.ZAxis)
            End If
        End Sub

        Public Sub SetDrawConnectionAngle(Optional c As PipeSystemConnection = Nothing)
            m_Mode = Mode.ConnectionAngle
            m_Angle = Double.NaN
            ' Keeps the previous connection when none is passed. NaN makes the first sample apply
            ' the full angle instead of a difference.
            If Not c Is Nothing Then m_Connection = c
        End Sub

        Public Sub Connect()
            ' Ignored before SetDrawConnectionPlainAngle has created a placer.
            If Not (m_FittingPlacer Is Nothing) Then m_FittingPlacer.Connect()
        End Sub

        Public Sub ApplyConnData(cd As ConnData)
            ' Lets the caller pick an entry directly, for example one taken from ConnDatas,
            ' bypassing the cursor sectors; ignored before a placer exists.
            If Not m_FittingPlacer Is Nothing Then m_FittingPlacer.ApplyConnData(cd)
        End Sub

        Public Sub AddConnected(f As Fitting)
            ' Fittings added here are moved, rotated, drawn and marked modified together with the
            ' object.
            m_ConnectedFittings.Add(f)
        End Sub

        ''' <summary>
        ''' Each branch compares the new input with the stored value and returns NoChange when it is
        ''' equal, which spares a redraw; otherwise only the difference is applied.
        ''' </summary>
        Protected Overrides Function Sampler(prompts As Autodesk.AutoCAD.EditorInput.JigPrompts) As Autodesk.AutoCAD.EditorInput.SamplerStatus
            Dim p As Autodesk.AutoCAD.EditorInput.PromptPointResult
            Dim pPo As Autodesk.AutoCAD.EditorInput.JigPromptPointOptions
            Dim at As Autodesk.AutoCAD.EditorInput.PromptDoubleResult
            Dim aPo As Autodesk.AutoCAD.EditorInput.JigPromptAngleOptions

            If DrawMode = Mode.Point Then
                ' pozíció
                pPo = New Autodesk.AutoCAD.EditorInput.JigPromptPointOptions()
                pPo.UserInputControls = Autodesk.AutoCAD.EditorInput.UserInputControls.GovernedByOrthoMode Or
                    Autodesk.AutoCAD.EditorInput.UserInputControls.Accept3dCoordinates
                pPo.Cursor = Autodesk.AutoCAD.EditorInput.CursorType.NoSpecial
                pPo.Message = "Pozíció: "
                p = prompts.AcquirePoint(pPo)
                ' m_Point starts at the origin, so a first cursor exactly at the origin counts as
                ' no change.
                If m_Point.Equals(p.Value) Then Return Autodesk.AutoCAD.EditorInput.SamplerStatus.NoChange
                m_point = p.Value
                ' The displacement from the object's current position to the cursor, applied to
                ' the object and to every fitting.
                Dim v As Vector3d = m_Object.Position.GetVectorTo(p.Value)
                m_Object.Displace(v)
                For Each f As Fitting In m_ConnectedFittings
                    f.Displace(v)
                Next
                Return Autodesk.AutoCAD.EditorInput.SamplerStatus.OK
            ElseIf DrawMode = Mode.Angle Then
                ' normál irány
                aPo = New Autodesk.AutoCAD.EditorInput.JigPromptAngleOptions()
                aPo.UserInputControls = Autodesk.AutoCAD.EditorInput.UserInputControls.GovernedByOrthoMode Or
                    Autodesk.AutoCAD.EditorInput.UserInputControls.Accept3dCoordinates
                aPo.Cursor = Autodesk.AutoCAD.EditorInput.CursorType.CrosshairNoRotate
                aPo.DefaultValue = 0
                aPo.Message = "Szög: "
                aPo.BasePoint = m_Object.Position
                aPo.UseBasePoint = True
                at = prompts.AcquireAngle(aPo)
                If m_Angle.Equals(at.Value) Then Return Autodesk.AutoCAD.EditorInput.SamplerStatus.NoChange

                ' Rotates by the change in angle about Z through the object's position; going from
                ' 0.2 to 0.5 rad turns the group by 0.3.
                m_Object.Rotate(at.Value - m_Angle, New Vector3d(0, 0, 1), m_Object.Position)
                For Each f As Fitting In m_ConnectedFittings
                    f.Rotate(at.Value - m_Angle, New Vector3d(0, 0, 1), m_Object.Position)
                Next
                m_Angle = at.Value
                Return Autodesk.AutoCAD.EditorInput.SamplerStatus.OK
            ElseIf DrawMode = Mode.InsertableDirection Then
                ' insertable-ek irányítása
                aPo = New Autodesk.AutoCAD.EditorInput.JigPromptAngleOptions()
                aPo.UserInputControls = Autodesk.AutoCAD.EditorInput.UserInputControls.GovernedByOrthoMode Or
                    Autodesk.AutoCAD.EditorInput.UserInputControls.Accept3dCoordinates
                aPo.Cursor = Autodesk.AutoCAD.EditorInput.CursorType.CrosshairNoRotate
                aPo.DefaultValue = 0
                aPo.Message = "Szög: "
                aPo.BasePoint = m_Point
                aPo.UseBasePoint = True
                at = prompts.AcquireAngle(aPo)
                If Not m_Angle.Equals(at.Value) Then
                    m_Angle = at.Value
                    ' a and s bound the half-plane facing away from m_InsAngle, 90° to 270° past
                    ' it. The second test covers that range shifted down by 2π when it extends
                    ' past 2π. With m_InsAngle 0, a cursor at π flips the object and m_InsAngle
                    ' becomes π; a later cursor at 0 falls in [−π/2, π/2) and flips it back.
                    Dim a As Double = m_InsAngle + 90 / 360 * 2 * Math.PI
                    Dim s As Double = m_InsAngle + 270 / 360 * 2 * Math.PI
                    If a <= m_Angle And m_Angle < s Or
                        a - 2 * Math.PI <= m_Angle And m_Angle < (s - 2 * Math.PI) Then
                        ' Half a turn about the object's own normal, applied to the fittings too;
                        ' m_InsAngle follows and is wrapped back to 2π or below.
                        m_Object.Rotate(Math.PI, m_Object.Normal, m_Object.Position)
                        For Each f As Fitting In m_ConnectedFittings
                            f.Rotate(Math.PI, m_Object.Normal, m_Object.Position)
                        Next
                        m_InsAngle += Math.PI
                        DrawingManager.Instance.AlternateConnections(m_Object)
                        If m_InsAngle > 2 * Math.PI Then m_InsAngle -= 2 * Math.PI
                    End If

                    Return Autodesk.AutoCAD.EditorInput.SamplerStatus.OK
                Else
                    Return Autodesk.AutoCAD.EditorInput.SamplerStatus.NoChange
                End If
            ElseIf DrawMode = Mode.ConnectionPlainAngle Then
                ' csatlakozási sík szöge
                aPo = New Autodesk.AutoCAD.EditorInput.JigPromptAngleOptions()
                aPo.UserInputControls = Autodesk.AutoCAD.EditorInput.UserInputControls.GovernedByOrthoMode Or
                    Autodesk.AutoCAD.EditorInput.UserInputControls.Accept3dCoordinates
                aPo.Cursor = Autodesk.AutoCAD.EditorInput.CursorType.CrosshairNoRotate
                aPo.DefaultValue = 0
                aPo.Message = "Szög: "
                aPo.BasePoint = m_Point
                aPo.UseBasePoint = True
                at = prompts.AcquireAngle(aPo)
                If Not m_Angle.Equals(at.Value) Then
                    m_Angle = at.Value
                    ' The placer picks the sector containing the cursor and applies its entry;
                    ' without a placer the sample counts as no change.
                    If Not (m_FittingPlacer Is Nothing) Then
                        Return m_FittingPlacer.ToAngle(m_Angle)
                    End If
                End If
                Return Autodesk.AutoCAD.EditorInput.SamplerStatus.NoChange
            ElseIf DrawMode = Mode.ConnectionAngle Then
                aPo = New Autodesk.AutoCAD.EditorInput.JigPromptAngleOptions()
                aPo.UserInputControls = Autodesk.AutoCAD.EditorInput.UserInputControls.GovernedByOrthoMode Or
                    Autodesk.AutoCAD.EditorInput.UserInputControls.Accept3dCoordinates
                aPo.Cursor = Autodesk.AutoCAD.EditorInput.CursorType.CrosshairNoRotate
                aPo.DefaultValue = 0
                aPo.Message = "Szög: "
                aPo.BasePoint = m_Object.Position
                aPo.UseBasePoint = True
                at = prompts.AcquireAngle(aPo)
                ' The first sample after SetDrawConnectionAngle rotates by the full negative
                ' cursor angle. Later samples rotate by old minus new, so the total stays at minus
                ' the current cursor angle: cursor 0.3 then 0.5 gives rotations of −0.3 and −0.2.
                If Double.IsNaN(m_Angle) Then
                    ' első alkalommal forgatunk
                    m_Angle = at.Value
                    m_Object.Rotate(-m_Angle, m_Connection.Vector, m_Object.Position)
                    For Each f As Fitting In m_ConnectedFittings
                        f.Rotate(-m_Angle, m_Connection.Vector, m_Object.Position)
                    Next
                    Return Autodesk.AutoCAD.EditorInput.SamplerStatus.OK
                Else
                    If Not m_Angle.Equals(at.Value) Then
                        ' csak relatíve tudok forgatni -.-
                        m_Object.Rotate(m_Angle - at.Value, m_Connection.Vector, m_Object.Position)
                        For Each f As Fitting In m_ConnectedFittings
                            f.Rotate(m_Angle - at.Value, m_Connection.Vector, m_Object.Position)
                        Next
                        m_Angle = at.Value

                        Return Autodesk.AutoCAD.EditorInput.SamplerStatus.OK
                    Else
                        Return Autodesk.AutoCAD.EditorInput.SamplerStatus.NoChange
                    End If
                End If
            End If

        End Function

        Protected Overrides Sub ViewportDraw(draw As Autodesk.AutoCAD.GraphicsInterface.ViewportDraw)
            MyBase.ViewportDraw(draw)
            Dim p2 As Point2d = draw.Viewport.GetNumPixelsInUnitSquare(m_Object.Position)
            ' Averages the pixels per unit in X and Y at the object's position and inverts the
            ' result: 4 and 4 pixels give 0.25.
            m_Norm = 2 / (p2.X + p2.Y)
        End Sub

        Protected Overrides Function WorldDraw(draw As Autodesk.AutoCAD.GraphicsInterface.WorldDraw) As Boolean

            ' Draws nothing while the drawing manager reports no active drawing.
            If Not DrawingManager.Instance.IsDrawing() Then Return False

            ' The object's block reference and each fitting's object are fetched through the cache
            ' by handle and disposed after drawing.
            Using br As Autodesk.AutoCAD.DatabaseServices.BlockReference = TryCast(WrapperCache.Instance.GetDBObject(DrawingManager.Instance.Document, m_Object.Handle), Autodesk.AutoCAD.DatabaseServices.BlockReference)
                draw.Geometry.Draw(br)
                For Each f As Fitting In m_ConnecTedFittings
                    Using objci As Autodesk.AutoCAD.DatabaseServices.DBObject = WrapperCache.Instance.GetDBObject(DrawingManager.Instance.Document, f.Handle)
                        draw.Geometry.Draw(objci)
                    End Using
                Next

                ' Red, green and blue lines along the block's X, Y and Z show its orientation in
                ' every mode except Point.
                If Not m_Mode = Mode.Point Then
                    CreateSupportAxis(draw, Autodesk.AutoCAD.Colors.Color.FromColor(System.Drawing.Color.Red), Vector3d.XAxis, br)
                    CreateSupportAxis(draw, Autodesk.AutoCAD.Colors.Color.FromColor(System.Drawing.Color.Green), Vector3d.YAxis, br)
                    CreateSupportAxis(draw, Autodesk.AutoCAD.Colors.Color.FromColor(System.Drawing.Color.Blue), Vector3d.ZAxis, br)
                End If
            End Using
        End Function

        Private Sub CreateSupportAxis(draw As Autodesk.AutoCAD.GraphicsInterface.WorldDraw, c As Autodesk.AutoCAD.Colors.Color, v As Vector3d, blk As Autodesk.AutoCAD.DatabaseServices.BlockReference)
            ' Runs from −10 to +50 pixels along the axis in block coordinates and is then placed
            ' with the block's transform; with m_Norm 0.25 it spans −2.5 to 12.5 units before that
            ' transform.
            Using l As New Autodesk.AutoCAD.DatabaseServices.Line(Point3d.Origin - 10 * m_Norm * v _
                                     , Point3d.Origin + 50 * m_Norm * v)
                l.Color = c
                l.LineWeight = Autodesk.AutoCAD.DatabaseServices.LineWeight.LineWeight200
                l.TransformBy(blk.BlockTransform)
                draw.Geometry.Draw(l)
            End Using
        End Sub

    End Class
End Namespace
