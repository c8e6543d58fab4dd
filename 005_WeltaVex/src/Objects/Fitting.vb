' Provides the common base for pipe fittings, with up to four connection ends (index 0 to 3), each
' holding a diameter, a connection length and a connectivity, plus material, system and a loss
' coefficient. Init reads a data set row, fills the index 0 values and adds connection 0 on the +X
' axis. Subclasses then call CreateConnection for indexes 1 to 3, which falls back to the index 0
' values for empty fields and places each end at a given angle in the XY plane.
' CreateBlockTableRecord draws the block from the resulting m_Connections list, and SetValue
' writes stored values back by property name. ObjectCreated puts the entity on the layer taken
' from System, so SetSystem has to run before it.
Imports Autodesk.AutoCAD
Imports Autodesk.AutoCAD.DatabaseServices
Imports WeltaVex.Database
Imports Autodesk.AutoCAD.ApplicationServices
Imports System.Reflection

Namespace Objects
    Public MustInherit Class Fitting
        Inherits NonPipe
        ''' <summary>
        ''' The index 1 to 3 values are Protected so subclasses can expose them as Diameter1,
        ''' Length1 and so on. Only CreateConnection or SetValue fills them, and otherwise they stay
        ''' Nothing or 0.
        ''' </summary>
        Protected m_Diameter1 As String
        Protected m_Length1 As Double
        Protected m_Connectivity1 As Integer

        Protected m_Diameter2 As String
        Protected m_Length2 As Double
        Protected m_Connectivity2 As Integer

        Protected m_Diameter3 As String
        Protected m_Length3 As Double
        Protected m_Connectivity3 As Integer


        ''' <summary>
        ''' Init and SetValue fill the index 0 values, and CreateConnection falls back to them when
        ''' an index 1 to 3 field is empty.
        ''' </summary>
        Private m_Diameter0 As String
        Private m_Length0 As Double
        Private m_Connectivity0 As Integer

        Private m_Material As Integer

        Private m_System As Integer
        ''' <summary>
        ''' Init overwrites this only when a k-factor field exists. Otherwise it keeps what
        ''' SetKFactor or SetValue stored, or 0.
        ''' </summary>
        Private m_KFactor As Double


        ''' <summary>
        ''' Builds a new array on each call, so a caller can change the result without affecting
        ''' later calls.
        ''' </summary>
        Public Shared ReadOnly Property FittingTypes() As Global.System.Type()
            Get
                Return New Global.System.Type() {GetType(Coupling), GetType(Cross), GetType(Elbow), GetType(Plug), GetType(Tee), GetType(Valve), GetType(WallPiece), GetType(Y), GetType(LongCoupling), GetType(ShortCoupling), GetType(CleanerCoupling)}
            End Get
        End Property
        ''' <summary>
        ''' System is read by ObjectCreated to choose the layer, so it must be set before the object
        ''' is created.
        ''' </summary>
        Public Sub SetSystem(ByVal sys As Integer)
            m_System = sys
        End Sub
        Public Sub SetKFactor(ByVal value As Double)
            m_KFactor = value
        End Sub

        Public Sub New()

        End Sub
        Public Sub New(ByVal h As Handle)
            MyBase.New(h)
        End Sub
        ''' <summary>
        ''' Finds a property named Diameter plus the index by reflection on the runtime type, so it
        ''' sees only the DiameterN members the concrete class declares. For example, Tee has
        ''' Diameter0 to Diameter2, so idx 3 on a Tee returns Nothing.
        ''' </summary>
        Public ReadOnly Property Diameter(ByVal idx As Integer) As String
            Get
                Dim pi As PropertyInfo = Me.GetType().GetProperty("Diameter" & idx.ToString())
                If (Not pi Is Nothing) Then
                    Return CStr(pi.GetValue(Me, New Object() {}))
                Else
                    Return Nothing
                End If
            End Get
        End Property
        ''' <summary>
        ''' Uses the same reflection lookup as Diameter. A missing ConnectivityN property yields 0,
        ''' which can't be told apart from a stored connectivity of 0.
        ''' </summary>
        Public ReadOnly Property Connectivity(ByVal idx As Integer) As Integer
            Get
                Dim pi As PropertyInfo = Me.GetType().GetProperty("Connectivity" & idx.ToString())
                If (Not pi Is Nothing) Then
                    Return CInt(pi.GetValue(Me, New Object() {}))
                Else
                    Return 0
                End If
            End Get
        End Property


        <WrapperProperty(Category:="Egyéb", Name:="Rendszer", Description:="Elem Rendszere", Domain:="System")>
        Public ReadOnly Property System() As Integer
            Get
                Return m_System
            End Get
        End Property
        <WrapperProperty(Category:="Egyéb", Name:="Anyag", Description:="Idom anyaga", Domain:="Material")>
        Public ReadOnly Property Material() As Integer
            Get
                Return m_Material
            End Get
        End Property


        <WrapperProperty(Category:="Fizikai", Name:="Zeta", Description:="Idom Zeta értéke")>
        Public ReadOnly Property KFactor() As Double
            Get
                Return m_KFactor
            End Get
        End Property

        <WrapperProperty(Category:="Kapcsolatok", Name:="Átmérő0 [mm]", Description:="0 ssz. kapcsolat átmérője")>
        Public ReadOnly Property Diameter0() As String
            Get
                Return m_Diameter0
            End Get
        End Property

        <WrapperProperty(Category:="Kapcsolatok", Name:="Hossz0 [mm]", Description:="0 ssz. kapcsolat hossza")>
        Public ReadOnly Property Length0() As Double
            Get
                Return m_Length0
            End Get
        End Property

        <WrapperProperty(Category:="Kapcsolatok", Name:="Kapcsolódás0", Description:="0 ssz. kapcsolat csatlakozása", Domain:="Connectivity")>
        Public ReadOnly Property Connectivity0() As Integer
            Get
                Return m_Connectivity0
            End Get
        End Property


        ''' <summary>
        ''' After the base handling, fetches the database object for this handle and moves it to the
        ''' layer for the current System only if it is an Entity. The Using block disposes the
        ''' object afterwards.
        ''' </summary>
        Protected Overrides Sub ObjectCreated(ByVal doc As Autodesk.AutoCAD.ApplicationServices.Document)
            MyBase.ObjectCreated(doc)
            Using dbo As DBObject = WrapperCache.Instance.GetDBObject(doc, Me.Handle)
                If (TypeOf dbo Is Entity) Then
                    WrapperCache.Instance.SetLayer(doc, DirectCast(dbo, Entity), Me.System)
                End If
            End Using
        End Sub

        Protected Overrides Sub BlockCreating(ByVal blockRef As BlockReference, ByVal doc As Autodesk.AutoCAD.ApplicationServices.Document)
            MyBase.BlockCreating(blockRef, doc)
        End Sub
        ''' <summary>
        ''' Draws the body first, then the end markers. A subclass can replace the body through
        ''' CreateBTRInside (Plug draws none), but the markers always come from
        ''' CreateBTRConnections.
        ''' </summary>
        Protected Overrides Sub CreateBlockTableRecord(btr As BlockTableRecord, ByVal doc As Autodesk.AutoCAD.ApplicationServices.Document)
            CreateBTRInside(btr, doc)
            CreateBTRConnections(btr, doc)
        End Sub
        ''' <summary>
        ''' Draws one line from the block origin to each connection point, so a Tee shows three
        ''' spokes meeting at the origin. The ByBlock colour makes the geometry follow the colour of
        ''' the block reference.
        ''' </summary>
        Protected Overridable Sub CreateBTRInside(btr As BlockTableRecord, ByVal doc As Autodesk.AutoCAD.ApplicationServices.Document)
            For Each connection As PipeSystemConnection In m_Connections
                Dim p1 As Geometry.Point3d = New Geometry.Point3d(0, 0, 0)
                Dim l As Line = New Line(p1, connection.Point)
                l.Color = Autodesk.AutoCAD.Colors.Color.FromColorIndex(Autodesk.AutoCAD.Colors.ColorMethod.ByBlock, 0)
                WrapperCache.Instance.AddToBlockTableRecord(doc, btr, l)
            Next
        End Sub
        ''' <summary>
        ''' For each connection, draws a circle of radius DiameterNum / 2 on the end point, with its
        ''' normal along the connection vector, then a male or female marker. Any other connection
        ''' type gets only the circle. Each marker is laid out as if the end faced +X and is then
        ''' rotated into place about the end point.
        ''' </summary>
        Protected Sub CreateBTRConnections(btr As BlockTableRecord, ByVal doc As Autodesk.AutoCAD.ApplicationServices.Document)
            For Each connection As PipeSystemConnection In m_Connections
                ' Gives the marker depth in drawing units: male markers reach this far outward
                ' past the end, and female markers reach this far back toward the fitting.
                Dim hl As Integer = 8
                Dim c As Circle = New Circle(connection.Point, connection.Vector, connection.DiameterNum / 2.0)
                c.Color = Autodesk.AutoCAD.Colors.Color.FromColorIndex(Autodesk.AutoCAD.Colors.ColorMethod.ByBlock, 0)
                WrapperCache.Instance.AddToBlockTableRecord(doc, btr, c)
                Select Case connection.ConnectionType
                    ' The male marker is two circles of radius r - 2 (r = DiameterNum / 2), one on
                    ' the end and one hl further out, joined by two diagonal lines. For
                    ' DiameterNum 50 the circles have radius 23 and sit 8 apart.
                    Case Objects.PipeObjectConnection.PipeObjectConnectionType._male
                        Dim p1 As Geometry.Point3d = New Geometry.Point3d(connection.Point.X + hl, connection.Point.Y, connection.Point.Z)
                        Dim p2 As Geometry.Point3d = New Geometry.Point3d(connection.Point.X, connection.Point.Y, connection.Point.Z + connection.DiameterNum / 2.0 - 2)
                        Dim p3 As Geometry.Point3d = New Geometry.Point3d(connection.Point.X, connection.Point.Y + connection.DiameterNum / 2.0 - 2, connection.Point.Z)

                        Dim p4 As Geometry.Point3d = New Geometry.Point3d(p1.X, p1.Y, p1.Z - connection.DiameterNum / 2.0 + 2)
                        Dim p5 As Geometry.Point3d = New Geometry.Point3d(p1.X, p1.Y - connection.DiameterNum / 2.0 + 2, p1.Z)


                        Dim lc As Circle = New Circle(p1, New Geometry.Vector3d(1, 0, 0), connection.DiameterNum / 2.0 - 2)
                        lc.Color = Autodesk.AutoCAD.Colors.Color.FromColorIndex(Autodesk.AutoCAD.Colors.ColorMethod.ByBlock, 0)
                        Dim rc As Circle = New Circle(connection.Point, New Geometry.Vector3d(1, 0, 0), connection.DiameterNum / 2.0 - 2)
                        rc.Color = Autodesk.AutoCAD.Colors.Color.FromColorIndex(Autodesk.AutoCAD.Colors.ColorMethod.ByBlock, 0)


                        Dim l1 As Line = New Line(p2, p5)
                        l1.Color = Autodesk.AutoCAD.Colors.Color.FromColorIndex(Autodesk.AutoCAD.Colors.ColorMethod.ByBlock, 0)
                        Dim l2 As Line = New Line(p4, p3)
                        l2.Color = Autodesk.AutoCAD.Colors.Color.FromColorIndex(Autodesk.AutoCAD.Colors.ColorMethod.ByBlock, 0)
                        Dim m As Geometry.Matrix3d = New Geometry.Matrix3d

                        ' The first rotation turns the +X layout about world Z to the direction of
                        ' the vector in the XY plane. For vector (0, 1, 0) the angle is π/2 and
                        ' the marker then points along +Y.
                        Dim v As Geometry.Vector3d = New Geometry.Vector3d(connection.Vector.X, connection.Vector.Y, 0)
                        Dim angle As Double = Math.Atan2(v.Y, v.X)
                        m = Geometry.Matrix3d.Rotation(angle, New Geometry.Vector3d(0, 0, 1), connection.Point)
                        lc.TransformBy(m)
                        rc.TransformBy(m)
                        l1.TransformBy(m)
                        l2.TransformBy(m)
                        ' The second rotation tilts the marker out of the XY plane about v3, the
                        ' horizontal axis at right angles to v, by the angle from v to the full
                        ' vector. For any vector with Z = 0 that angle is 0.
                        Dim v3 As Geometry.Vector3d = New Geometry.Vector3d
                        v3 = v.RotateBy(-Math.PI / 2, New Geometry.Vector3d(0, 0, 1))
                        m = Geometry.Matrix3d.Rotation(v.GetAngleTo(connection.Vector, v3), v3, connection.Point)
                        lc.TransformBy(m)
                        rc.TransformBy(m)
                        l1.TransformBy(m)
                        l2.TransformBy(m)

                        WrapperCache.Instance.AddToBlockTableRecord(doc, btr, lc)
                        WrapperCache.Instance.AddToBlockTableRecord(doc, btr, rc)
                        WrapperCache.Instance.AddToBlockTableRecord(doc, btr, l1)
                        WrapperCache.Instance.AddToBlockTableRecord(doc, btr, l2)
                    ' The female marker is one circle of full radius r set hl back from the end,
                    ' joined to the end's rim by two diagonal lines. It gets the same two
                    ' rotations as the male marker.
                    Case Objects.PipeObjectConnection.PipeObjectConnectionType._female
                        Dim p1 As Geometry.Point3d = New Geometry.Point3d(connection.Point.X - hl, connection.Point.Y, connection.Point.Z)
                        Dim p2 As Geometry.Point3d = New Geometry.Point3d(connection.Point.X, connection.Point.Y, connection.Point.Z + connection.DiameterNum / 2.0)
                        Dim p3 As Geometry.Point3d = New Geometry.Point3d(connection.Point.X, connection.Point.Y + connection.DiameterNum / 2.0, connection.Point.Z)

                        Dim p4 As Geometry.Point3d = New Geometry.Point3d(p1.X, p1.Y, p1.Z - connection.DiameterNum / 2.0)
                        Dim p5 As Geometry.Point3d = New Geometry.Point3d(p1.X, p1.Y - connection.DiameterNum / 2.0, p1.Z)


                        Dim c2 As Circle = New Circle(p1, New Geometry.Vector3d(1, 0, 0), connection.DiameterNum / 2.0)
                        c2.Color = Autodesk.AutoCAD.Colors.Color.FromColorIndex(Autodesk.AutoCAD.Colors.ColorMethod.ByBlock, 0)

                        Dim l1 As Line = New Line(p2, p5)
                        l1.Color = Autodesk.AutoCAD.Colors.Color.FromColorIndex(Autodesk.AutoCAD.Colors.ColorMethod.ByBlock, 0)
                        Dim l2 As Line = New Line(p4, p3)
                        l2.Color = Autodesk.AutoCAD.Colors.Color.FromColorIndex(Autodesk.AutoCAD.Colors.ColorMethod.ByBlock, 0)
                        Dim m As Geometry.Matrix3d = New Geometry.Matrix3d

                        Dim v As Geometry.Vector3d = New Geometry.Vector3d(connection.Vector.X, connection.Vector.Y, 0)
                        Dim angle As Double = Math.Atan2(v.Y, v.X)
                        m = Geometry.Matrix3d.Rotation(angle, New Geometry.Vector3d(0, 0, 1), connection.Point)
                        c2.TransformBy(m)
                        l1.TransformBy(m)
                        l2.TransformBy(m)
                        Dim v3 As Geometry.Vector3d = New Geometry.Vector3d
                        v3 = v.RotateBy(-Math.PI / 2, New Geometry.Vector3d(0, 0, 1))
                        m = Geometry.Matrix3d.Rotation(v.GetAngleTo(connection.Vector, v3), v3, connection.Point)
                        c2.TransformBy(m)
                        l1.TransformBy(m)
                        l2.TransformBy(m)
                        WrapperCache.Instance.AddToBlockTableRecord(doc, btr, c2)
                        WrapperCache.Instance.AddToBlockTableRecord(doc, btr, l1)
                        WrapperCache.Instance.AddToBlockTableRecord(doc, btr, l2)
                End Select


            Next
        End Sub

        ''' <summary>
        ''' CInt and CDbl throw on values they can't convert. TryCast turns a non-string diameter0
        ''' into Nothing.
        ''' </summary>
        Protected Overrides Sub Init(ByVal ds As Database.Table.Index.IndexDataSet)
            MyBase.Init(ds)


            m_Material = CInt(ds.Fields.FieldByName("material").Value)

            m_Diameter0 = TryCast(ds.Fields.FieldByName("diameter0").Value, String)
            m_Connectivity0 = CInt(ds.Fields.FieldByName("connectivity0").Value)
            m_Length0 = CDbl(ds.Fields.FieldByName("l0").Value)
            ' k-factor is optional. A Nothing field keeps the current KFactor.
            Dim kf As Database.Field = ds.Fields.FieldByName("k-factor")
            If Not kf Is Nothing Then
                m_KFactor = CDbl(kf.Value)
            End If

            ' Connection 0 lies on +X at distance Length0 and faces outward, so with l0 = 40 its
            ' point is (40, 0, 0). When a subclass calls CreateConnection after MyBase.Init,
            ' connection 0 is first in m_Connections.
            Dim pfc0 As FittingConnection = New FittingConnection(Me, 0)
            pfc0.Diameter = m_Diameter0
            pfc0.Point = New Geometry.Point3d(m_Length0, 0, 0)
            pfc0.Vector = New Geometry.Vector3d(1, 0, 0)
            pfc0.ConnectionType = CType(m_Connectivity0, PipeObjectConnection.PipeObjectConnectionType)
            pfc0.Angle = 0
            pfc0.Distance = m_Length0
            m_Connections.Add(pfc0)

        End Sub
        ''' <summary>
        ''' Reads the fields directly, not by reflection, so it returns index 1 to 3 lengths even on
        ''' types with no LengthN property. Any other index gives 0.
        ''' </summary>
        Public ReadOnly Property Length(ByVal idx As Integer) As Double
            Get
                Select Case idx
                    Case 0
                        Return Me.m_Length0
                    Case 1
                        Return Me.m_Length1
                    Case 2
                        Return Me.m_Length2
                    Case 3
                        Return Me.m_Length3
                    Case Else
                        Return 0
                End Select
            End Get

        End Property
        ''' <summary>
        ''' String.Equals is ordinal and case-sensitive, so a name such as "length0" changes nothing
        ''' here, and unknown names are ignored. Diameters use TryCast, so a non-string value stores
        ''' Nothing, while CInt and CDbl throw on values they can't convert.
        ''' </summary>
        Public Overrides Sub SetValue(ByVal name As String, ByVal value As Object)
            MyBase.SetValue(name, value)

            If String.Equals(name, "Material") Then
                m_Material = CInt(value)
            End If
            If String.Equals(name, "KFactor") Then
                m_KFactor = CDbl(value)
            End If

            If String.Equals(name, "Diameter0") Then
                m_Diameter0 = TryCast(value, String)
            End If
            If String.Equals(name, "Connectivity0") Then
                m_Connectivity0 = CInt(value)
            End If
            If String.Equals(name, "Length0") Then
                m_Length0 = CDbl(value)
            End If

            If String.Equals(name, "Diameter1") Then
                m_Diameter1 = TryCast(value, String)
            End If
            If String.Equals(name, "Connectivity1") Then
                m_Connectivity1 = CInt(value)
            End If
            If String.Equals(name, "Length1") Then
                m_Length1 = CDbl(value)
            End If

            If String.Equals(name, "Diameter2") Then
                m_Diameter2 = TryCast(value, String)
            End If
            If String.Equals(name, "Connectivity2") Then
                m_Connectivity2 = CInt(value)
            End If
            If String.Equals(name, "Length2") Then
                m_Length2 = CDbl(value)
            End If

            If String.Equals(name, "Diameter3") Then
                m_Diameter3 = TryCast(value, String)
            End If
            If String.Equals(name, "Connectivity3") Then
                m_Connectivity3 = CInt(value)
            End If
            If String.Equals(name, "Length3") Then
                m_Length3 = CDbl(value)
            End If

            If (name.Equals("System")) Then
                m_System = CInt(value)
            End If
        End Sub
        ''' <summary>
        ''' Fills index idx from connectivityN, diameterN and lN, using the index 0 value wherever a
        ''' field's Value is Nothing, so Fitting.Init must run first. The fields themselves must
        ''' exist. Any idx outside 1 to 3 throws in SetConnectivityValue before anything is stored
        ''' or added.
        ''' </summary>
        Protected Overridable Sub CreateConnection(ByVal ds As Database.Table.Index.IndexDataSet, ByVal idx As Integer, ByVal angle As Double)
            Dim nConnectivity As Integer
            If Not ds.Fields.FieldByName("connectivity" & idx.ToString()).Value Is Nothing Then
                nConnectivity = CInt(ds.Fields.FieldByName("connectivity" & idx.ToString()).Value)
            Else
                nConnectivity = Me.Connectivity0
            End If
            SetConnectivityValue(idx, nConnectivity)

            Dim nDiameter As String
            If Not ds.Fields.FieldByName("diameter" & idx.ToString()).Value Is Nothing Then
                nDiameter = ds.Fields.FieldByName("diameter" & idx.ToString()).Value.ToString()
            Else
                nDiameter = Me.Diameter0
            End If
            SetDiameterValue(idx, nDiameter)

            Dim nLength As Double
            If Not ds.Fields.FieldByName("l" & idx.ToString()).Value Is Nothing Then
                nLength = CDbl(ds.Fields.FieldByName("l" & idx.ToString()).Value)
            Else
                nLength = Me.Length0
            End If

            SetLengthValue(idx, nLength)

            Dim pfc1 As FittingConnection = New FittingConnection(Me, idx)
            pfc1.Diameter = nDiameter
            ' angle is in degrees, and the end sits nLength along that direction, facing outward.
            ' For angle 90 and nLength 60 the point is about (0, 60, 0); for angle 180 it is (-60,
            ' 0, 0), facing -X.
            pfc1.Point = New Geometry.Point3d(Math.Cos(angle * Math.PI / 180.0) * nLength, Math.Sin(angle * Math.PI / 180.0) * nLength, 0)
            pfc1.Vector = New Geometry.Vector3d(Math.Cos(angle * Math.PI / 180.0), Math.Sin(angle * Math.PI / 180.0), 0)
            pfc1.ConnectionType = CType(nConnectivity, PipeObjectConnection.PipeObjectConnectionType)
            pfc1.Angle = angle
            pfc1.Distance = nLength
            m_Connections.Add(pfc1)
        End Sub

        ''' <summary>
        ''' These setters accept only indexes 1 to 3. Index 0 is filled by Init, so passing 0 throws
        ''' ArgumentException.
        ''' </summary>
        Private Sub SetConnectivityValue(ByVal i As Integer, ByVal c As Integer)
            Select Case i
                Case 1
                    m_Connectivity1 = c
                Case 2
                    m_Connectivity2 = c
                Case 3
                    m_Connectivity3 = c
                Case Else
                    Throw New ArgumentException
            End Select
        End Sub

        Private Sub SetDiameterValue(ByVal i As Integer, ByVal d As String)
            Select Case i
                Case 1
                    m_Diameter1 = d
                Case 2
                    m_Diameter2 = d
                Case 3
                    m_Diameter3 = d
                Case Else
                    Throw New ArgumentException
            End Select
        End Sub

        Private Sub SetLengthValue(ByVal i As Integer, ByVal l As Double)
            Select Case i
                Case 1
                    m_Length1 = l
                Case 2
                    m_Length2 = l
                Case 3
                    m_Length3 = l
                Case Else
                    Throw New ArgumentException
            End Select

        End Sub
    End Class
End Namespace
