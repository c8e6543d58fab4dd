' Wraps a roof block in the drawing and keeps its rain-drainage data: placement taken from the
' block reference, physical settings from a RoofForm or from stored values, and a list of
' RoofDrainItem slots that point to RoofDrain objects by handle. The flow properties combine area,
' slope, runoff coefficient and project-wide rain settings read from ProjectManager, and return 0
' if any lookup or conversion fails. The two list-reading properties bracket their WrapperCache
' lookups with StartCache and EndCache. Linking a drain also records the roof handle on the drain,
' while erasing a drain only clears the slot's handle and leaves the slot in the list.
Option Compare Text

Imports System.Runtime
Imports System.Collections.Generic
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports WeltaVex.ProjectMan
Imports WeltaVex.Database
Imports WeltaVex.Drawing
Imports WeltaVex.Math
Imports WeltaVex.Extensions.Frequent
Imports System.Linq

Namespace Objects
    Public Class Roof
        Inherits Wrapper
        Implements IListBackDoorUpdateable

        ''' <summary>
        ''' Waterproofing of the roof, which decides the rain drain parts of the material list.
        ''' </summary>
        Public Enum m_eRoofIsolationType
            ''' <summary>
            ''' These numbers are what the plain Integer IsolationType holds; nothing converts
            ''' between them, so stored values must match them.
            ''' </summary>
            PVC = 0
            FPO = 1
            Bitumen = 2
        End Enum

#Region "Public members"

        Public Sub New()
            MyBase.New()
        End Sub

        Public Sub New(ByVal h As Handle)
            MyBase.New(h)
        End Sub

        <WrapperProperty(Category:="Fizikai", Name:="Tető típus", Description:="Tető típus", Visible:=False)> _
        Public ReadOnly Property RoofType() As Integer
            Get
                Return m_RoofType
            End Get
        End Property

        <WrapperProperty(Category:="Egyéb", Name:="Fiktív", Description:="Fiktív")> _
        Public ReadOnly Property Fictive() As Boolean
            Get
                Return m_Fictive
            End Get
        End Property

        <WrapperProperty(Category:="Fizikai", Name:="Lefolyási tényező", Description:="Lefolyási tényező")> _
        Public ReadOnly Property Runoff() As Double
            Get
                Return m_Runoff
            End Get
        End Property

        ''' <summary>
        ''' Slope in degrees; the flow formulas multiply it by PI/180 before taking the cosine.
        ''' </summary>
        <WrapperProperty(Category:="Fizikai", Name:="Lejtés", Description:="Lejtés")> _
        Public ReadOnly Property RoofGrad() As Double
            Get
                Return m_RoofGrad
            End Get
        End Property

        ''' <summary>
        ''' Stored apart from RoofGrad and set on its own by Initialize and SetValue; nothing in
        ''' this class derives one from the other, so callers must keep them consistent.
        ''' </summary>
        <WrapperProperty(Category:="Fizikai", Name:="Lejtés", Description:="Lejtés", Visible:=False)> _
        Public ReadOnly Property RoofGradRad() As Double
            Get
                Return m_RoofGradRad
            End Get
        End Property

        <WrapperProperty(Category:="Fizikai", Name:="Magasság", Description:="Magasság")> _
        Public ReadOnly Property RoofHeight() As Integer
            Get
                Return m_RoofHeight
            End Get
        End Property

        ''' <summary>
        ''' Added unchanged to every flow result, the emergency ones included.
        ''' </summary>
        <WrapperProperty(Category:="Fizikai", Name:="Plusz vízmennyiség", Description:="Plusz vízmennyiség")> _
        Public ReadOnly Property RoofPlusRain() As Integer
            Get
                Return m_RoofPlusRain
            End Get
        End Property

        ''' <summary>
        ''' When positive, this given quantity replaces the computed design flow in
        ''' VeloWithEmergency; HasWaterQty counts any non-zero value, even a negative one, while
        ''' VeloWithEmergency only uses values above zero.
        ''' </summary>
        <WrapperProperty(Category:="Fizikai", Name:="Megadott vízmennyiség", Description:="Megadott vízmennyiség")> _
        Public ReadOnly Property RoofWaterQty() As Double
            Get
                Return m_RoofWaterQty
            End Get
        End Property


        ''' <summary>
        ''' Waterproofing of the roof as an m_eRoofIsolationType value.
        ''' </summary>
        <WrapperProperty(Category:="Fizikai", Name:="Szigetelés típusa", Description:="Szigetelés típusa")> _
        Public ReadOnly Property IsolationType() As Integer
            Get
                Return m_IsolationType
            End Get
        End Property

        ''' <summary>
        ''' Non-zero when the roof has a vapour barrier membrane.
        ''' </summary>
        <WrapperProperty(Category:="Fizikai", Name:="Párazáró fólia", Description:="Párazáró fólia")> _
        Public ReadOnly Property VaporBarrierMembrane() As Integer
            Get
                Return m_VaporBarrierMembrane
            End Get
        End Property

        <WrapperProperty(Category:="Geometria", Name:="Pozíció", Description:="Elem poziciója")> _
        Public ReadOnly Property Position() As Point3d
            Get
                Return m_Position
            End Get
        End Property

        <WrapperProperty(Category:="Geometria", Name:="Normális", Description:="Elem normál vektora")> _
        Public ReadOnly Property Normal() As Vector3d
            Get
                Return m_Normal
            End Get
        End Property

        <WrapperProperty(Category:="Geometria", Name:="Forgatás", Description:="Normál vektor körüli elforgatás")> _
        Public ReadOnly Property Rotation() As Double
            Get
                Return m_Rotation
            End Get
        End Property

        ''' <summary>
        ''' Design flow: the plan area divided by cos(slope) gives the sloped area, which is
        ''' multiplied by the project RainStrength over 10^4, the runoff coefficient and
        ''' VacuumRiskFactor, and then RoofPlusRain is added. Example: area 100, slope 0,
        ''' RainStrength 300, runoff 1, factor 1 and plus rain 2 give 100·300/10000 + 2 = 5.
        ''' </summary>
        <WrapperProperty(Category:="Fizikai", Name:="Térfogatáram [l/s]", Description:="Térfogatáram [l/s]")> _
        Public ReadOnly Property Velo() As Double
            Get
                Try
                    ' CInt rounds the stored rain strength half to even, so a fractional project
                    ' value is rounded before use.
                    Dim rainStrength = CInt(ProjectManager.Instance.Project.GetProperty("RainStrength"))

                    Return ((Me.Area / System.Math.Cos(Me.RoofGrad * System.Math.PI / 180)) * rainStrength / (10 ^ 4) * Me.Runoff * CDbl(ProjectManager.Instance.Project.GetProperty("VacuumRiskFactor"))) + Me.RoofPlusRain
                Catch ex As System.Exception
                End Try
                ' Reached when any project lookup, conversion or arithmetic step throws; the
                ' exception is dropped and callers see a flow of 0.
                Return 0
            End Get
        End Property

        ''' <summary>
        ''' With a given water quantity, normal mode returns it plus RoofPlusRain, and emergency
        ''' mode returns the flow computed from RainStrength100 minus that given quantity. Without
        ''' one, emergency mode uses RainStrength100 − RainStrength. Example: 300 and 500 give an
        ''' emergency strength of 200, so area 100, slope 0, runoff 1 and factor 1 yield 2 plus
        ''' RoofPlusRain.
        ''' </summary>
        Public ReadOnly Property VeloWithEmergency(Optional emergency As Boolean = False) As Double
            Get
                Try
                    If Me.RoofWaterQty > 0 Then
                        If emergency Then
                            Return ((Me.Area / System.Math.Cos(Me.RoofGrad * System.Math.PI / 180)) * CInt(ProjectManager.Instance.Project.GetProperty("RainStrength100")) / (10 ^ 4) * Me.Runoff * CDbl(ProjectManager.Instance.Project.GetProperty("VacuumRiskFactor")) - Me.RoofWaterQty) + RoofPlusRain
                        Else
                            Return RoofWaterQty + RoofPlusRain
                        End If
                    Else
                        Dim rainStrength = CInt(ProjectManager.Instance.Project.GetProperty("RainStrength"))
                        ' In emergency mode the strength becomes RainStrength100 minus
                        ' RainStrength, so the result covers only the part above the normal
                        ' strength.
                        If emergency Then rainStrength = CInt(ProjectManager.Instance.Project.GetProperty("RainStrength100")) - rainStrength
                        Return ((Me.Area / System.Math.Cos(Me.RoofGrad * System.Math.PI / 180)) * rainStrength / (10 ^ 4) * Me.Runoff * CDbl(ProjectManager.Instance.Project.GetProperty("VacuumRiskFactor"))) + Me.RoofPlusRain
                    End If
                Catch ex As System.Exception
                End Try
                Return 0
            End Get
        End Property

        <WrapperProperty(Category:="Fizikai", Name:="Terület", Description:="Terület")> _
        Public ReadOnly Property Area() As Double
            Get
                Return m_Area
            End Get
        End Property

        ''' <summary>
        ''' Counts linked drains whose EmergencyOverFlow equals the argument, skipping empty slots,
        ''' zero handles and handles that no longer resolve to a RoofDrain, so cleared slots are not
        ''' counted, unlike in RoofDrainCount. EndCache sits in Finally so the cache is closed even
        ''' if a lookup throws.
        ''' </summary>
        Public ReadOnly Property RoofDrainsRealCount(Optional emergency As Boolean = False) As Integer
            Get
                Dim i As Integer = 0
                WrapperCache.Instance.StartCache(DrawingManager.Instance.Document)
                Try
                    For Each rdi As RoofDrainItem In m_RoofDrains
                        If rdi IsNot Nothing Then
                            ' The handle's Long value is converted to Boolean, so any non-zero
                            ' handle counts as set.
                            If rdi.Handle.Value Then
                                Dim w = WrapperCache.Instance.Retrieve(DrawingManager.Instance.Document, rdi.Handle, False)
                                If TypeOf (w) Is RoofDrain Then
                                    If DirectCast(w, RoofDrain).EmergencyOverFlow = emergency Then
                                        i += 1
                                    End If
                                End If
                            End If
                        End If
                    Next
                Finally
                    WrapperCache.Instance.EndCache(DrawingManager.Instance.Document)
                End Try
                Return i
            End Get
        End Property

        Public ReadOnly Property HasWaterQty() As Boolean
            Get
                Return Not m_RoofWaterQty = 0
            End Get
        End Property

        ''' <summary>
        ''' Counts every slot, including those whose handle was cleared by EraseRoofDrain.
        ''' </summary>
        Public ReadOnly Property RoofDrainCount() As Integer
            Get
                Return m_RoofDrains.Count
            End Get
        End Property

        Public ReadOnly Property RoofDrains(ByVal idx As Integer) As RoofDrainItem
            Get
                ' Out-of-range indexes, negative ones included, return Nothing instead of
                ' throwing.
                If -1 < idx And idx < m_RoofDrains.Count Then
                    Return m_RoofDrains(idx)
                End If
                Return Nothing
            End Get
        End Property

        ''' <summary>
        ''' Builds one string per slot and advances k even on a miss, so positions stay aligned with
        ''' the list; slots whose handle does not resolve to a NonPipe stay Nothing.
        ''' </summary>
        <WrapperProperty(Category:="Egyéb", Name:="Tetőösszefolyók", Description:="Tetőösszefolyók", Store:=False)> _
        Public ReadOnly Property RoofDrains() As String()
            Get
                Dim k As Integer
                Dim str As String() = New String(m_RoofDrains.Count - 1) {}
                k = 0
                WrapperCache.Instance.StartCache(DrawingManager.Instance.Document)
                Try
                    For Each rd As RoofDrainItem In m_RoofDrains
                        Dim rdd As NonPipe = TryCast(WrapperCache.Instance.Retrieve(DrawingManager.Instance.Document, rd.Handle, False), NonPipe)
                        If rdd IsNot Nothing Then
                            ' Appending to an element that is still Nothing yields just the type
                            ' name looked up from the object's TypeName.
                            str(k) += DatabaseManager.Instance.GetTypeNameById(rdd.TypeName).ToString
                        End If
                        k += 1
                    Next
                Finally
                    WrapperCache.Instance.EndCache(DrawingManager.Instance.Document)
                End Try
                Return str
            End Get
        End Property

        ''' <summary>
        ''' After the base correction, finds slots whose handle no longer resolves to a RoofDrain in
        ''' the given document and clears them with EraseRoofDrain, marking the roof modified for
        ''' each one found. Handles are collected first and erased in a second pass, so the list is
        ''' not changed while the loop reads it.
        ''' </summary>
        Public Overrides Sub Correct(doc As Autodesk.AutoCAD.ApplicationServices.Document)
            MyBase.Correct(doc)
            Dim [rem] As New List(Of Handle)
            For i As Int32 = 0 To Me.RoofDrainCount - 1
                Dim ri = Me.RoofDrains(i)
                Dim rd = TryCast(WrapperCache.Instance.Retrieve(doc, ri.Handle, False), RoofDrain)
                If rd Is Nothing Then
                    [rem].Add(ri.Handle)
                End If
            Next

            For Each rh In [rem]
                If Me.EraseRoofDrain(rh) > -1 Then
                    Me.Modified(doc)
                End If
            Next
        End Sub

        ''' <summary>
        ''' Area and WaterQty are copied only for a fictive roof, so a real roof keeps its earlier
        ''' m_Area and m_RoofWaterQty. Isolation type and vapour barrier are not set here and arrive
        ''' only through SetValue.
        ''' </summary>
        Public Sub Initialize(ByVal form As RoofForm)
            m_Fictive = form.Fictive
            If form.Fictive Then
                m_Area = form.Area
                m_RoofWaterQty = form.WaterQty
            End If

            m_RoofType = CType(form.RoofType, Integer)
            m_Runoff = form.Runoff
            m_RoofGrad = form.RoofGrad
            m_RoofGradRad = form.RoofGradRad
            m_RoofHeight = form.RoofHeight
            m_RoofPlusRain = form.RoofPlusRain
        End Sub

        ''' <summary>
        ''' Links a drain both ways: the slot stores the drain's handle, the drain stores this
        ''' roof's m_Handle, and the drain is then marked modified in the active document. An
        ''' already linked handle reuses its slot; a new drain gets an item indexed at the current
        ''' count and is unregistered from the drawing manager's document before it is appended.
        ''' </summary>
        Public Sub SetRoofDrain(ByVal rd As RoofDrain)
            Dim idx As Integer = Me.IndexFromHandle(rd.Handle)
            Dim i As RoofDrainItem

            If idx <> -1 Then
                i = m_RoofDrains(idx)
            Else
                i = New RoofDrainItem(Me, Me.RoofDrainCount())
            End If

            i.SetValue("Handle", rd.Handle.Value)
            rd.SetValue("Roof", m_Handle.Value)
            rd.Modified(Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument)

            If idx <> -1 Then
                ' RoofDrainItem is a class, so the slot already holds the updated item and this
                ' only stores the same reference again.
                m_RoofDrains(idx) = i
            Else
                rd.Unregister(DrawingManager.Instance.Document)
                m_RoofDrains.Add(i)
            End If
        End Sub

        Public Function EraseRoofDrain(ByVal rd As RoofDrain) As Integer
            Return EraseRoofDrain(rd.Handle)
        End Function

        ''' <summary>
        ''' Returns the slot index of the handle, or -1 when it is not linked. The slot stays in the
        ''' list and is only given 0 as its Handle value, so later indexes do not shift and
        ''' RoofDrainCount is unchanged. The drain's own Roof value is not touched here.
        ''' </summary>
        Public Function EraseRoofDrain(ByVal h As Handle) As Integer
            Dim idx As Integer = Me.IndexFromHandle(h)
            Dim i As RoofDrainItem

            If idx >= m_RoofDrains.Count Then
                idx = -1
            End If

            If idx <> -1 Then
                i = m_RoofDrains(idx)
                i.SetValue("Handle", 0)
                m_RoofDrains(idx) = i
            End If

            Return idx
        End Function

        ''' <summary>
        ''' Linear search that returns the first slot whose handle equals h, or -1 if none does.
        ''' </summary>
        Private Function IndexFromHandle(ByVal h As Handle) As Integer
            Dim i As Integer
            For i = 0 To m_RoofDrains.Count - 1
                If m_RoofDrains(i).Handle.Equals(h) Then
                    Return i
                End If
            Next

            Return -1
        End Function

        ''' <summary>
        ''' Takes the roof's handle and placement from its block reference; SetRoofDrain writes this
        ''' handle onto drains, so it has to be set before drains are linked.
        ''' </summary>
        Public Sub SetBlock(ByVal br As BlockReference)
            m_Handle = CType(br, DBObject).Handle
            m_Position = br.Position()
            m_Normal = br.Normal
            m_Rotation = br.Rotation
        End Sub

#End Region

#Region "Implements Wrapper"

        ''' <summary>
        ''' Only rotations about an axis parallel to Z are allowed, which keeps the roof in its
        ''' horizontal plane.
        ''' </summary>
        Public Overrides Function CanRotate(ByVal axis As Vector3d) As Boolean
            Return axis.IsParallelTo(Vector3d.ZAxis)
        End Function

        Protected Overrides Sub Rotate(e As Entity, angle As Double, axis As Vector3d, center As Point3d, doc As Autodesk.AutoCAD.ApplicationServices.Document)
        End Sub

        ''' <summary>
        ''' Mirrors the position and allows the operation only if the point stays put or moves
        ''' horizontally. Example: the vertical plane x = 5 sends (0,0,0) to (10,0,0), a horizontal
        ''' move, so True; the horizontal plane z = 5 sends it to (0,0,10), so False.
        ''' </summary>
        Public Overrides Function CanMirror(ByVal plane As Plane) As Boolean
            Dim pos As Point3d = Me.Position.TransformBy(Matrix3d.Mirroring(plane))
            Dim v As Vector3d = pos.GetVectorTo(Me.Position())

            If (v.Length <> 0) AndAlso Not v.IsPerpendicularTo(Vector3d.ZAxis) Then
                Return False
            End If

            Return True
        End Function

        Protected Overrides Sub Mirror(e As Entity, plane As Plane, doc As Autodesk.AutoCAD.ApplicationServices.Document)
        End Sub

        ''' <summary>
        ''' Only moves with no Z component are accepted.
        ''' </summary>
        Public Overrides Function CanDisplace(ByVal v As Vector3d) As Boolean
            Return v.IsPerpendicularTo(Vector3d.ZAxis)
        End Function

        Protected Overrides Sub Displace(e As Entity, v As Vector3d, doc As Autodesk.AutoCAD.ApplicationServices.Document)
        End Sub

        Public Overrides Sub ApplyPlaceAndRotation(ByVal e As Entity, doc As Autodesk.AutoCAD.ApplicationServices.Document)
        End Sub

        ''' <summary>
        ''' Drops the Z part of a move, so (3, 4, 5) becomes (3, 4, 0) and the roof keeps its
        ''' height.
        ''' </summary>
        Protected Overrides Function ModifyDisplacement(v As Vector3d) As Vector3d
            Dim vec = New Vector3d(v.X, v.Y, 0)
            Return vec
        End Function

#End Region

#Region "Implements IBackDoorUpdateable"

        ''' <summary>
        ''' The base handles its own names first; names here are matched with case-sensitive
        ''' String.Equals. Most values are assigned without an explicit conversion, relying on
        ''' late-bound conversion from Object, so a value of the wrong kind fails at assignment.
        ''' </summary>
        Public Overrides Sub SetValue(ByVal name As String, ByVal value As Object)
            MyBase.SetValue(name, value)
            If name.Equals("Runoff") Then m_Runoff = value
            If name.Equals("Fictive") Then m_Fictive = value
            If name.Equals("RoofType") Then m_RoofType = value
            If name.Equals("RoofGrad") Then m_RoofGrad = value
            If name.Equals("RoofGradRad") Then m_RoofGradRad = value
            If name.Equals("RoofHeight") Then m_RoofHeight = value
            If name.Equals("RoofPlusRain") Then m_RoofPlusRain = value
            If name.Equals("Area") Then m_Area = value
            If name.Equals("Position") Then m_Position = CType(value, Point3d)
            If name.Equals("Rotation") Then m_Rotation = CDbl(value)
            If name.Equals("Normal") Then m_Normal = CType(value, Vector3d)
            If name.Equals("RoofWaterQty") Then m_RoofWaterQty = value
            If name.Equals("IsolationType") Then m_IsolationType = value
            If name.Equals("VaporBarrierMembrane") Then m_VaporBarrierMembrane = value
        End Sub

        ''' <summary>
        ''' Only items with a non-zero handle are kept, and each kept item's Index is reset to its
        ''' new position, so slots cleared by EraseRoofDrain drop out when the list is reloaded and
        ''' the indexes close up. The name test uses = under Option Compare Text, so it is
        ''' case-insensitive, unlike SetValue.
        ''' </summary>
        Protected Overridable Sub AddItem(ByVal name As String, ByVal item As Object)
            If name = "RoofDrains" Then
                Dim rdi As RoofDrainItem = TryCast(item, RoofDrainItem)
                If rdi.Handle.Value Then
                    rdi.SetValue("Index", m_RoofDrains.Count)
                    m_RoofDrains.Add(rdi)
                End If
            End If
        End Sub

#End Region

#Region "Implements IListBackDoorUpdateable"

        ''' <summary>
        ''' Interface entry point that forwards to the overridable AddItem, so a derived class can
        ''' change how items are added.
        ''' </summary>
        Private Sub AddItem1(name As String, item As Object) Implements IListBackDoorUpdateable.AddItem
            Me.AddItem(name, item)
        End Sub

        ''' <summary>
        ''' Only the drain list is cleared; any other name is ignored.
        ''' </summary>
        Private Sub Clear(name As String) Implements IListBackDoorUpdateable.Clear
            If name = "RoofDrains" Then
                m_RoofDrains.Clear()
            End If
        End Sub

#End Region

#Region "Private members"

        Private m_Runoff As Double
        Private m_RoofType As Integer
        Private m_Fictive As Boolean = False
        Private m_RoofGrad As Double
        Private m_RoofGradRad As Double
        Private m_RoofHeight As Integer
        Private m_RoofPlusRain As Integer
        ''' <summary>
        ''' Slot positions are the indexes that EraseRoofDrain returns and RoofDrains(idx) reads;
        ''' EraseRoofDrain never removes slots, only Clear does.
        ''' </summary>
        Private m_RoofDrains As New List(Of RoofDrainItem)
        Private m_Position As Point3d
        Private m_Rotation As Double
        Private m_Normal As Vector3d
        Private m_RoofWaterQty As Double = 0
        Private m_IsolationType As Integer
        Private m_VaporBarrierMembrane As Integer

        ' Roof "primitives"
        Private m_Area As Double
#End Region

    End Class
End Namespace
