' Models a pipe element as a wrapper around one drawing entity, a Line when straight or an Arc
' when bent, with two connection ends (index 0 and 1) whose points, direction vectors, length and
' links to neighbouring elements are kept in step with that entity. Physical data such as inner
' and outer diameter, coupling use and connection types come from a database table keyed by family
' and diameter string. Initialize must run before CreateLine or CreateArc, because the geometry
' methods write into the two connections it creates. The shared JoinPipes routine merges chains of
' connected straight pipes that share family, diameter and system into one new line and rewires
' the neighbours at its far ends.
Option Compare Text

Imports Autodesk.AutoCAD
Imports Microsoft.VisualBasic
Imports Autodesk.AutoCAD.LayerManager
Imports System
Imports System.Collections.Generic
Imports System.ComponentModel
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports WeltaVex.Database
Imports WeltaVex.Drawing
Namespace Objects
Public Class Pipe
	Inherits PipeSystem
	Implements ILabelable


	''' <summary>
	''' Walks model space and, for each straight pipe, follows its connections outward on both sides
	''' while the neighbour is a straight pipe of the same family, diameter and system not yet
	''' visited. If anything was absorbed, one new pipe of the same runtime type is drawn between
	''' the two far points, linked to the far neighbours, and the old pieces are erased. Only
	''' subclasses of Pipe pass the IsSubclassOf test, so objects of exact type Pipe are skipped.
	''' </summary>
	Public Shared Sub JoinPipes(ByVal doc As Autodesk.AutoCAD.ApplicationServices.Document)
		' Holds every handle already used as a starting pipe or absorbed into a chain, so no pipe
		' is merged twice and a chain is not rebuilt from one of its other members.
		Dim processedPipes As New List(Of Handle)

		Using bt As BlockTable = TryCast(WrapperCache.Instance.GetDBObject(doc, doc.Database.BlockTableId), BlockTable)
			Using btr As BlockTableRecord = TryCast(WrapperCache.Instance.GetDBObject(doc, bt.Item(BlockTableRecord.ModelSpace)), BlockTableRecord)
				For Each id As ObjectId In btr
					Dim h As Handle
					Using dbo As DBObject = WrapperCache.Instance.GetDBObject(doc, id)
						h = dbo.Handle
					End Using

					If processedPipes.Contains(h) Then Continue For
					processedPipes.Add(h)

					Dim ent1 As Wrapper = WrapperCache.Instance.Retrieve(doc, h, False)
					If ent1 Is Nothing Then Continue For
					If Not ent1.GetType.IsSubclassOf(GetType(Pipe)) Then Continue For

					Dim p1 As Pipe = CType(ent1, Pipe)

					If p1.Arc Then Continue For

					' These arrays hold the current far end on each side: the neighbour handle,
					' that neighbour's connection index, the point and the vector. They start at
					' p1's own ends and move outward as pipes are absorbed.
					Dim conns(1) As Handle
					conns(0) = p1(0).Connected
					conns(1) = p1(1).Connected
					Dim conni(1) As Integer
					conni(0) = p1(0).ConnectedIndex
					conni(1) = p1(1).ConnectedIndex
					Dim pts(1) As Geometry.Point3d
					pts(0) = p1(0).Point
					pts(1) = p1(1).Point
					Dim vec(1) As Geometry.Vector3d
					vec(0) = p1(0).Vector
					vec(1) = p1(1).Vector

					Dim conndels As New List(Of PipeSystem)

					For i As Integer = 0 To 1
						'itt járja be a csövet a két legvégén
						Dim connend As Pipe = Nothing
						' A handle value of 0 marks an open end, so nothing is walked on this
						' side.
						If conns(i).Value.Equals(0L) Then Continue For

						Dim ent2 As Wrapper = WrapperCache.Instance.Retrieve(doc, conns(i), False)

						If ent2 IsNot Nothing AndAlso ent2.GetType.IsSubclassOf(GetType(Pipe)) AndAlso Not CType(ent2, Pipe).Arc Then
							connend = CType(ent2, Pipe)
						End If

						' A neighbour is absorbed only if it is a straight pipe, not yet walked,
						' with the same Family, Diameter and System as p1; the first mismatch or
						' open end stops the walk on that side.
						Do While connend IsNot Nothing AndAlso Not processedPipes.Contains(connend.Handle) AndAlso connend.Family = p1.Family AndAlso Not connend.Arc AndAlso connend.Diameter.Equals(p1.Diameter) AndAlso connend.System = p1.System
							processedPipes.Add(connend.Handle)

							' conni(i) is the index on connend through which the walk arrived, so
							' the chain continues from its opposite end. For example, if p1's end
							' 1 is linked to connend's end 0, the new far end becomes connend(1)
							' and its onward link.
							If conni(i).Equals(0) Then
								conns(i) = connend(1).Connected
								conni(i) = connend(1).ConnectedIndex
								pts(i) = connend(1).Point
								vec(i) = connend(1).Vector
							Else
								conns(i) = connend(0).Connected
								conni(i) = connend(0).ConnectedIndex
								pts(i) = connend(0).Point
								vec(i) = connend(0).Vector
							End If

							conndels.Add(connend)

							connend = Nothing
							If conns(i).Value <> 0 Then
								Dim ent3 As Wrapper = WrapperCache.Instance.Retrieve(doc, conns(i), False)

								If ent3 IsNot Nothing AndAlso ent3.GetType.IsSubclassOf(GetType(Pipe)) AndAlso Not CType(ent3, Pipe).Arc Then
									connend = CType(ent3, Pipe)
								End If
							End If
						Loop
					Next
					' When no neighbour was absorbed, the far ends still equal p1's own links, so
					' p1 is left untouched.
					If Not p1(0).Connected.Equals(conns(0)) Or Not p1(0).ConnectedIndex.Equals(conni(0)) Or Not p1(1).Connected.Equals(conns(1)) Or Not p1(1).ConnectedIndex.Equals(conni(1)) Then
						' Creating the object from p1's runtime type keeps the subclass; this
						' needs a public parameterless constructor on that type.
						Dim p2 As Pipe = CType(Activator.CreateInstance(p1.GetType(), New Object() {}), Pipe)
						p2.InitializeByPipe(p1)
						p2.CreateLine(pts(0), pts(1), doc)

						' The new line is added to model space during the enumeration, so its
						' handle is recorded here and the outer loop skips it if it reaches it.
						processedPipes.Add(p2.Handle)

						For i As Integer = 0 To 1
							p2(i).SetValue("Connected", conns(i).Value)
							p2(i).SetValue("ConnectedIndex", conni(i))
							' ApplyPlaceAndRotation below recomputes Point and Vector from the
							' line, so on a line of nonzero length the vector stored here is
							' replaced by a unit vector along the line.
							p2(i).Point = pts(i)
							p2(i).Vector = vec(i)

							Using ln As Line = TryCast(WrapperCache.Instance.GetDBObject(doc, p2.Handle), Line)
								ln.UpgradeOpen()
								ln.StartPoint = p2(0).Point
								ln.EndPoint = p2(1).Point
								p2.ApplyPlaceAndRotation(ln, doc)
								' The neighbour at this far end has its connection at index
								' conni(i) pointed back to the new pipe and its end i, replacing
								' its link to the absorbed pipe.
								Dim e2 As Wrapper = WrapperCache.Instance.Retrieve(doc, p2(i).Connected, False)
								If e2 IsNot Nothing AndAlso e2.GetType.IsSubclassOf(GetType(PipeSystem)) Then
									Dim ps2 As PipeSystem = CType(e2, PipeSystem)
									Dim pc As PipeSystemConnection = ps2(p2(i).ConnectedIndex)
									If pc IsNot Nothing Then
										pc.SetValue("Connected", p2.Handle.Value)
										pc.SetValue("ConnectedIndex", i)
										pc.Owner.Modified(doc)
									End If
								End If
							End Using
						Next

						p2.Modified(doc)

						' Erasing happens only after the new pipe and the neighbours have been
						' relinked, so the neighbours never refer to a handle with no replacement.
						p1.EraseOnly(doc)
						For Each ps As PipeSystem In conndels
							ps.EraseOnly(doc)
						Next
					End If
				Next
			End Using
		End Using
	End Sub



	''' <summary>
	''' Looks up the pipefamily table by family id and returns the table name stored in the first
	''' matching row, or an empty string when no row matches.
	''' </summary>
	Public Shared Function GetTable(ByVal f As Integer) As String
		Dim tb As Database.Table = DatabaseManager.Instance("pipefamily")
		Dim ind As Database.Table.Index = tb.GetIndex("familyid", "familyid")
		ind.SetFilter(f)
		If ind.FilterDataSet.RecordCount > 0 Then
			ind.FilterDataSet.First()
			Return CStr(ind.FilterDataSet.Fields.FieldByName("table").Value)
		End If
		Return ""
	End Function

	Public Sub New()
		MyBase.New()
	End Sub

	Public Sub New(ByVal h As Handle)
		MyBase.New(h)
	End Sub


    <WrapperProperty("", "", "", True, "", True, 4, "", "", Category:="Geometria", Name:="Átmérő [mm]", Description:="Elem átmérője")>
    Public ReadOnly Property Diameter() As String Implements ILabelable.Diameter

		Get
			Return m_Diameter
		End Get

    End Property

    <WrapperProperty("", "", "", True, "", True, 4, "", "", Category:="Geometria", Name:="Belső átmérő [mm]", Description:="Elem belső átmérője")>
    Public ReadOnly Property InnerDiameter() As Double

		Get
			' A zero or NaN value means no table row was found, so an estimate is used: nominal
			' diameter minus 4 mm, for example "110" gives 106.
			If Double.IsNaN(m_InnerDiameter) OrElse m_InnerDiameter.Equals(0.0) Then
				Return GetDiameterNum() - 4
			End If
			Return m_InnerDiameter
		End Get

    End Property

    <WrapperProperty("", "", "", True, "", True, 4, "", "", Category:="Geometria", Name:="Külső átmérő [mm]", Description:="Elem külső átmérője")>
    Public ReadOnly Property OuterDiameter() As Double

		Get
			' Falls back to the nominal diameter, for example 3/4" gives 19.05, when no table
			' value was loaded.
			If Double.IsNaN(m_OuterDiameter) OrElse m_OuterDiameter.Equals(0.0) Then
				Return GetDiameterNum()
			End If
			Return m_OuterDiameter
		End Get

    End Property

    <WrapperProperty("", "", "", True, "", True, 4, "", "", Category:="Geometria", Name:="Rögzített", Description:="Az objektum átmérője rögzítve van")>
    Public Property [Fixed]() As Boolean

		Get
			Return m_Fixed
		End Get

		Set(ByVal Value As Boolean)
			m_Fixed = Value
		End Set

    End Property

    <WrapperProperty("", "", "", True, "", True, 4, "", "", Category:="Geometria", Name:="Strang sorszám", Description:="Strang sorszám")>
    Public ReadOnly Property StrangNumber() As String

		Get
			Return m_StrangNumber
		End Get

    End Property

    <WrapperProperty("", "", "", True, "", True, 4, "", "", Category:="Egyéb", Name:="Rendszer", Description:="Elem Rendszere", Domain:="System")>
    Public ReadOnly Property System() As Integer Implements ILabelable.System

		Get
			Return m_System
		End Get

    End Property

    <WrapperProperty("", "", "", True, "", True, 4, "", "", Category:="Geometria", Name:="Hossz [mm]", Description:="Cső hossza")>
    Public ReadOnly Property Length() As Double Implements ILabelable.Length

		Get
			Return m_Length
		End Get

    End Property

    <WrapperProperty("", "", "", True, "", True, 4, "", "", Category:="Fizikai", Name:="Térfogatáram [l/s]", Description:="Sebesség a csőben")>
    Public ReadOnly Property Velocity() As Double

		Get
			Return m_Velocity
		End Get

    End Property

    <WrapperProperty("", "", "", True, "", True, 4, "", "", Category:="Kapcsolatok", Name:="Kapcsolódás0", Description:="0 ssz. kapcsolat csatlakozása", Domain:="Connectivity", Store:=False)>
    Public ReadOnly Property Connectivity0() As Integer

		Get
			Return m_Connections(0).ConnectionType
		End Get

    End Property

    <WrapperProperty("", "", "", True, "", True, 4, "", "", Category:="Kapcsolatok", Name:="Kapcsolódás1", Description:="1 ssz. kapcsolat csatlakozása", Domain:="Connectivity", Store:=False)>
    Public ReadOnly Property Connectivity1() As Integer

		Get
			Return m_Connections(1).ConnectionType
		End Get

    End Property

    ''' <summary>
    ''' Heights are the Z coordinates of the connection points, which ApplyPlaceAndRotation keeps in
    ''' step with the entity.
    ''' </summary>
    <WrapperProperty("", "", "", True, "", True, 4, "", "", Category:="Kapcsolatok", Name:="Magasság0", Description:="0 ssz. kapcsolat magassága", Store:=False)>
    Public ReadOnly Property Height0() As Double

		Get
			Return m_Connections(0).Point.Z
		End Get

    End Property

    <WrapperProperty("", "", "", True, "", True, 4, "", "", Category:="Kapcsolatok", Name:="Magasság1", Description:="1 ssz. kapcsolat magassága", Store:=False)>
    Public ReadOnly Property Height1() As Double

		Get
			Return m_Connections(1).Point.Z
		End Get

    End Property

    <WrapperProperty("", "", "", True, "", True, 4, "", "", Category:="Fizikai", Name:="Áramlási sebesség [m/s]", Description:="Áramlási sebesség a csőben")>
    Public ReadOnly Property v_flow() As Double Implements ILabelable.v_flow

		Get
			Return m_v_flow
		End Get

    End Property

    <WrapperProperty("", "", "", True, "", True, 4, "", "", Visible:=False)>
    Public ReadOnly Property Arc() As Boolean Implements ILabelable.Arc

		Get
			Return m_Arc
		End Get

    End Property

    <WrapperProperty("", "", "", True, "", True, 4, "", "", Visible:=False)>
    Public ReadOnly Property UseCoupling() As Boolean

		Get
			Return m_UseCoupling
		End Get

    End Property

    <WrapperProperty("", "", "", True, "", True, 4, "", "", Category:="Fizikai", Name:="Strang", Description:="Strang")>
    Public ReadOnly Property IsStrang() As Boolean

		Get
			Return m_IsStrang
		End Get

    End Property

	Public ReadOnly Property Get_Handle_I() As Handle Implements ILabelable.Get_Handle_I
		Get
			Return Handle
		End Get
	End Property

	Public ReadOnly Property Get_Conns_I() As List(Of PipeSystemConnection) Implements ILabelable.Get_Conns_I
		Get
			Return Get_Conns
		End Get
	End Property

	Public ReadOnly Property ConnectionCount_I() As Integer Implements ILabelable.ConnectionCount_I
		Get
			Return ConnectionCount
		End Get
	End Property

	''' <summary>
	''' Shadows the base Family only to implement the interface member; it returns the base value
	''' unchanged.
	''' </summary>
	<WrapperProperty(Category:="Kereskedelmi adatok", Name:="Típuscsalád", Description:="Elem Családja", Domain:="Family")> _
	Public Shadows ReadOnly Property Family() As Integer Implements ILabelable.Family
		Get
			Return MyBase.Family
		End Get
	End Property

	''' <summary>
	''' Returns the outer diameter and writes the inner one through innerd, from the first row
	''' matching family and diameter. A missing table or row returns 0 and leaves innerd as passed.
	''' </summary>
	Public Overloads Shared Function GetInnerOuterDiameters(ByVal f As Integer, ByVal d As String, ByVal table As String, ByRef innerd As Double) As Double
		Dim tb As Database.Table = DatabaseManager.Instance(table)
        If tb Is Nothing Then Return 0
		Dim ind As Database.Table.Index = tb.GetIndex("family_diameter", New String(1) {"family", "diameter"})
		ind.SetFilter(New Object(1) {f, d})
		If ind.FilterDataSet.RecordCount > 0 Then
			ind.FilterDataSet.First()
			innerd = CDbl(ind.FilterDataSet.Fields.FieldByName("innerdiameter").Value)
			Return CDbl(ind.FilterDataSet.Fields.FieldByName("outerdiameter").Value)
		End If
		Return 0
	End Function

	''' <summary>
	''' Initialize resets m_Fixed to False, so the flag is copied only after it has run.
	''' </summary>
	Public Overridable Overloads Sub InitializeByPipe(ByVal p As Pipe)
		Initialize(p.Family, p.Diameter, p.System)
		m_Fixed = p.Fixed
	End Sub


	''' <summary>
	''' Builds the two connections in index order with placeholder geometry at the origin and
	''' opposite unit vectors. These are overwritten once a line or arc is created. The table lookup
	''' is optional; without a matching row, the inner and outer diameters keep their current values
	''' and the properties use their fallbacks.
	''' </summary>
	Public Overloads Sub Initialize(ByVal f As Integer, ByVal d As String, ByVal s As Integer)
		m_Family = f
		m_Diameter = d
		m_System = s
		Dim conn0 As New PipeSystemConnection(Me, 0)
		conn0.Diameter = m_Diameter
		conn0.Point = New Geometry.Point3d(0, 0, 0)
		conn0.Vector = New Geometry.Vector3d(1, 0, 0)

		m_Connections.Add(conn0)

		Dim conn1 As New PipeSystemConnection(Me, 1)

		conn1.Diameter = m_Diameter
		conn1.Point = New Geometry.Point3d(0, 0, 0)
		conn1.Vector = New Geometry.Vector3d(-1, 0, 0)
		m_Connections.Add(conn1)

		Dim tb As Database.Table = DatabaseManager.Instance(TableName)
		If tb Is Nothing Then Exit Sub
		Dim ind As Database.Table.Index = tb.GetIndex("family_diameter", New String(1) {"family", "diameter"})
		ind.SetFilter(New Object(1) {f, d})
		If ind.FilterDataSet.RecordCount > 0 Then
			ind.FilterDataSet.First()
			m_UseCoupling = CBool(ind.FilterDataSet.Fields.FieldByName("usecoupling").Value)
			m_InnerDiameter = CDbl(ind.FilterDataSet.Fields.FieldByName("innerdiameter").Value)
			m_OuterDiameter = CDbl(ind.FilterDataSet.Fields.FieldByName("outerdiameter").Value)
			conn0.ConnectionType = CInt(ind.FilterDataSet.Fields.FieldByName("connectivity0").Value)
			conn1.ConnectionType = CInt(ind.FilterDataSet.Fields.FieldByName("connectivity1").Value)
		End If

		m_Fixed = False
	End Sub

	Public Sub CreateLine(ByVal Start As Geometry.Point3d, ByVal [End] As Geometry.Point3d)
		DrawingManager.Instance.CheckDrawing()
		CreateLine(Start, [End], DrawingManager.Instance.Document)
	End Sub

	''' <summary>
	''' m_Arc is cleared first, so ApplyPlaceAndRotation takes the Line branch. The handle is read
	''' only after the line has been added to the block table.
	''' </summary>
	Public Sub CreateLine(ByVal Start As Geometry.Point3d, ByVal [End] As Geometry.Point3d, ByVal doc As Autodesk.AutoCAD.ApplicationServices.Document)
		m_Arc = False
		Dim ln As New Line(Start, [End])
		WrapperCache.Instance.AddToBlockTable(doc, ln)
		m_Handle = ln.Handle
		ApplyPlaceAndRotation(ln, doc)
		WrapperCache.Instance.SetLayer(doc, ln, Me.System)
	End Sub

	Public Sub Transform(ByVal Start As Geometry.Point3d, ByVal [End] As Geometry.Point3d)
		DrawingManager.Instance.CheckDrawing()
		Transform(Start, [End], DrawingManager.Instance.Document)
	End Sub

	''' <summary>
	''' Ignored for arc pipes. It rewrites the line's endpoints and then re-derives the connection
	''' points, vectors and length.
	''' </summary>
	Public Sub Transform(ByVal Start As Geometry.Point3d, ByVal [End] As Geometry.Point3d, ByVal doc As Autodesk.AutoCAD.ApplicationServices.Document)
		If m_Arc Then Exit Sub
		Using ln As Line = TryCast(WrapperCache.Instance.GetDBObject(doc, Handle), Line)
			ln.UpgradeOpen()
			ln.StartPoint = Start
			ln.EndPoint = [End]
			ApplyPlaceAndRotation(ln, doc)
		End Using
	End Sub

	''' <summary>
	''' Example: StartAngle 3π/2 and EndAngle π/2 give (π/2 − 3π/2 + 2π) mod 2π = π, so the length
	''' is π times the radius.
	''' </summary>
	Private Function GetArcLength(ByVal a As Arc) As Double
		If a.EndAngle = a.StartAngle Then Return 0
		' The arc runs counter-clockwise from StartAngle to EndAngle, also across angle 0.
		Return a.Radius * ((a.EndAngle - a.StartAngle + 2 * Math.PI) Mod (2 * Math.PI))
	End Function

	''' <summary>
	''' angle is the bend's sweep in radians. The arc's centre is offset by (r·tan(angle/2), r, 0),
	''' so both arc ends lie r·tan(angle/2) from center. For example, r = 1 and angle = π/2 put the
	''' arc's centre at center + (1, 1, 0) and its ends at center + (0, 1, 0) and center + (1, 0,
	''' 0).
	''' </summary>
	Public Sub CreateArc(ByVal center As Geometry.Point3d, ByVal radius As Double, ByVal angle As Double)
		DrawingManager.Instance.CheckDrawing()

		m_Arc = True
		Dim vec As New Geometry.Vector3d(radius * Math.Tan(angle / 2), radius, 0)
		' The arc ends at −π/2 radians and starts angle radians before that, so its end point lies
		' on the X direction from center.
		Dim a As New Arc(center + vec, radius, (-1.5707963267948966 - angle), -1.5707963267948966)
		WrapperCache.Instance.AddToBlockTable(DrawingManager.Instance.Document, a)
		m_Handle = a.Handle

		m_Length = GetArcLength(a)

		ApplyPlaceAndRotation(a, DrawingManager.Instance.Document)
		WrapperCache.Instance.SetLayer(DrawingManager.Instance.Document, a, Me.System)
	End Sub

	''' <summary>
	''' Moves the arc by v and then re-derives the connections; straight pipes are ignored.
	''' </summary>
	Public Sub DisplaceArc(ByVal v As Geometry.Vector3d)
		DrawingManager.Instance.CheckDrawing()
		If Not m_Arc Then Exit Sub

		Using a As Arc = TryCast(WrapperCache.Instance.GetDBObject(DrawingManager.Instance.Document, Handle), Arc)
			a.UpgradeOpen()
			a.TransformBy(Geometry.Matrix3d.Displacement(v))
			ApplyPlaceAndRotation(a, DrawingManager.Instance.Document)
		End Using
	End Sub

	''' <summary>
	''' Rotates the arc about axis through position and then re-derives the connections; straight
	''' pipes are ignored.
	''' </summary>
	Public Sub RotateArc(ByVal angle As Double, ByVal axis As Geometry.Vector3d, ByVal position As Geometry.Point3d)
		DrawingManager.Instance.CheckDrawing()
		If Not m_Arc Then Exit Sub
		Using a As Arc = TryCast(WrapperCache.Instance.GetDBObject(DrawingManager.Instance.Document, Handle), Arc)
			a.UpgradeOpen()
			a.TransformBy(Geometry.Matrix3d.Rotation(angle, axis, position))
			ApplyPlaceAndRotation(a, DrawingManager.Instance.Document)
		End Using
	End Sub

	''' <summary>
	''' Keeps EndAngle and moves StartAngle so that the sweep equals angle. For example, start 1,
	''' end 2 and angle 1.5 give diff 0.5, so start becomes 0.5. Connection 0 at EndPoint stays in
	''' place while connection 1 moves.
	''' </summary>
	Public Sub ModifyArc(ByVal angle As Double)
		DrawingManager.Instance.CheckDrawing()
		If Not m_Arc Then Exit Sub
		Using a As Arc = TryCast(WrapperCache.Instance.GetDBObject(DrawingManager.Instance.Document, Handle), Arc)
			a.UpgradeOpen()
			Dim diff As Double = angle + a.StartAngle - a.EndAngle
			a.StartAngle = a.StartAngle - diff
			ApplyPlaceAndRotation(a, DrawingManager.Instance.Document)
		End Using
	End Sub


	''' <summary>
	''' Unsaved pipes, with a handle of 0 or less, are skipped. A drawing session is opened only if
	''' none is active, and only that session is ended, or cancelled on error before rethrowing.
	''' </summary>
	Public Sub Refresh()
		If Handle.Value <= 0 Then Exit Sub

		Dim v As Boolean = DrawingManager.Instance.IsDrawing()
		If Not v Then DrawingManager.Instance.StartDrawing()
		Try
			Dim id As ObjectId = DrawingManager.Instance.Document.Database.GetObjectId(False, Handle, 0)
			If m_Arc Then
				Using a As Arc = TryCast(WrapperCache.Instance.GetDBObject(DrawingManager.Instance.Document, Handle), Arc)
					a.Draw()
				End Using
			Else
				Using pl As Line = TryCast(WrapperCache.Instance.GetDBObject(DrawingManager.Instance.Document, Handle), Line)
					pl.Draw()
				End Using
			End If

			If Not v Then DrawingManager.Instance.EndDrawing()
		Catch ex As Exception
			If Not v Then DrawingManager.Instance.CancelDrawing()
			Throw
		End Try
	End Sub

	''' <summary>
	''' The transform arguments are not used here; the connections are re-read from the current
	''' geometry of e.
	''' </summary>
	Protected Overrides Sub Rotate(ByVal e As Entity, ByVal angle As Double, ByVal axis As Geometry.Vector3d, ByVal center As Geometry.Point3d, ByVal doc As Autodesk.AutoCAD.ApplicationServices.Document)
		ApplyPlaceAndRotation(e, doc)
	End Sub

	Protected Overrides Sub Mirror(ByVal e As Entity, ByVal plane As Geometry.Plane, ByVal doc As Autodesk.AutoCAD.ApplicationServices.Document)
		ApplyPlaceAndRotation(e, doc)
	End Sub

	Protected Overrides Sub Displace(ByVal e As Entity, ByVal v As Geometry.Vector3d, ByVal doc As Autodesk.AutoCAD.ApplicationServices.Document)
		ApplyPlaceAndRotation(e, doc)
	End Sub

	''' <summary>
	''' Re-derives length, connection points and outward unit vectors from the entity. A Line is
	''' handled only when m_Arc is False and an Arc only when it is True. For a line from (0,0,0) to
	''' (2000,0,0), the length is 2000, vector 0 is (−1,0,0) and vector 1 is (1,0,0).
	''' </summary>
	Public Overrides Sub ApplyPlaceAndRotation(ByVal e As Entity, ByVal doc As Autodesk.AutoCAD.ApplicationServices.Document)

		Dim ln As Line = TryCast(e, Line)
		If ln IsNot Nothing Then
			If m_Arc Then Exit Sub

			m_Length = ln.StartPoint.DistanceTo(ln.EndPoint)

			Me(0).Point = ln.StartPoint
			Me(1).Point = ln.EndPoint
			' A zero-length line would divide by zero, so the previous vectors are kept.
			If m_Length <> 0 Then
				Me(0).Vector = ln.EndPoint.GetVectorTo(ln.StartPoint) / m_Length
				Me(1).Vector = ln.StartPoint.GetVectorTo(ln.EndPoint) / m_Length
			End If
		End If

		Dim ac As Arc = TryCast(e, Arc)
		If ac IsNot Nothing Then
			If Not m_Arc Then Exit Sub

			m_Length = GetArcLength(ac)
			' On an arc, connection 1 sits at StartPoint and connection 0 at EndPoint. With centre
			' at the origin, normal Z and start (1,0,0), the cross product gives (0,−1,0), the
			' tangent pointing out of the arc.
			Me(1).Point = ac.StartPoint
			Me(1).Vector = ac.Center.GetVectorTo(ac.StartPoint).CrossProduct(ac.Normal)
			Me(1).Vector = Me(1).Vector / Me(1).Vector.Length

			Me(0).Point = ac.EndPoint
			' The minus sign flips the tangent at the end so it also points outward. For end
			' (0,1,0) this gives (−1,0,0).
			Me(0).Vector = -ac.Center.GetVectorTo(ac.EndPoint).CrossProduct(ac.Normal)
			Me(0).Vector = Me(0).Vector / Me(0).Vector.Length
		End If
	End Sub

	Protected Function GetDiameterNum() As Double
		' A plain metric string such as "110" is parsed by CDbl, which follows the current culture
		' and throws on non-numeric text.
		If Not Diameter.Contains(Chr(34)) Then
			Return CDbl(Diameter)
		End If
		' Inch sizes: without a slash the number before the quote mark is read, so 2" gives 50.8 mm. With
		' a slash, characters 0 and 2 form the fraction, so 3/4" gives 19.05 mm.
		If Not Diameter.Contains("/") Then
			Return 25.4 * CDbl(Diameter.Remove(Diameter.IndexOf(Chr(34))))
		End If

		Return 25.4*(CDbl(Diameter(0).ToString)/CDbl(Diameter(2).ToString))
	End Function

    ''' <summary>
    ''' The base class stores the value first. A change of Diameter or Family then re-reads inner
    ''' and outer diameter from the table through recursive calls. When no row is found, both become
    ''' 0, so the properties fall back to their estimates. String.Equals here is an ordinal,
    ''' case-sensitive match.
    ''' </summary>
    Public Overrides Sub SetValue(ByVal name As String, ByVal value As Object)
        MyBase.SetValue(name, value)

        If String.Equals(name, "Diameter") Or String.Equals(name, "Family") Then
            If String.Equals(name, "Diameter") Then
                m_Diameter = CStr(value)
            End If
            Dim outerdiameter As Double = 0
            Dim innerdiameter As Double = 0
            innerdiameter = 0
            outerdiameter = GetInnerOuterDiameters(MyBase.Family, m_Diameter, TableName, innerdiameter)
            SetValue("InnerDiameter", innerdiameter)
            SetValue("OuterDiameter", outerdiameter)

        End If

        If String.Equals(name, "InnerDiameter") Then
            m_InnerDiameter = CDbl(value)

        End If

        If String.Equals(name, "OuterDiameter") Then
            m_OuterDiameter = CDbl(value)

        End If

        If String.Equals(name, "Fixed") Then
            m_Fixed = CBool(value)

        End If

        If String.Equals(name, "UseCoupling") Then
            m_UseCoupling = CBool(value)

        End If

        If String.Equals(name, "System") Then
            m_System = CInt(value)

        End If

        If String.Equals(name, "Length") Then
            m_Length = CDbl(value)

        End If

        If String.Equals(name, "Velocity") Then
            m_Velocity = CDbl(value)

        End If

        If String.Equals(name, "v_flow") Then
            m_v_flow = CDbl(value)

        End If

        If String.Equals(name, "Arc") Then
            m_Arc = CBool(value)

        End If

        If String.Equals(name, "StrangNumber") Then
            m_StrangNumber = CStr(value)

        End If

        If String.Equals(name, "IsStrang") Then
            m_IsStrang = CBool(value)

        End If

    End Sub


    ''' <summary>
    ''' Nominal size text, either metric such as "110" or inch with a quote mark; it is also the key
    ''' for table lookups.
    ''' </summary>
    Private m_Diameter As String

    ''' <summary>
    ''' Zero or NaN means no table value, which triggers the InnerDiameter fallback.
    ''' </summary>
    Private m_InnerDiameter As Double

    Private m_OuterDiameter As Double

    Private m_Fixed As Boolean


    Private m_System As Integer

    ''' <summary>
    ''' Recomputed from the entity by ApplyPlaceAndRotation, and from the arc by CreateArc.
    ''' </summary>
    Private m_Length As Double

    Private m_Velocity As Double

    ''' <summary>
    ''' Selects whether the handle refers to an Arc or a Line; every geometry method checks it
    ''' before casting the entity.
    ''' </summary>
    Private m_Arc As Boolean

    Private m_v_flow As Double

    Private m_UseCoupling As Boolean

    Private m_StrangNumber As String

    Private m_IsStrang As Boolean = False


	Private m_PostPipeList As List(Of Pipe) = Nothing


End Class
End Namespace
