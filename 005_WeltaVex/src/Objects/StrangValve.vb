' Valve fitting with two opposite connections along the X axis, built from the L0, L1 and diameter
' columns of its data row. Init replaces whatever connection list the base built with exactly two
' connections, copying missing L1 or diameter1 values from connection 0. CreateBlockTableRecord
' draws the valve symbol from the same lengths and the connection diameters. Both pipe-insertion
' properties are fixed at False, unlike Coupling, which derives them from matching diameters.
Imports WeltaVex.Database.Table.Index
Imports WeltaVex.Database
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.Colors

Namespace Objects
Public Class StrangValve
   Inherits Objects.EQFitting

#Region " Member variables "
   ''' <summary>
   ''' Distances from the origin to connection 0 (negative X) and connection 1 (positive X); Init
   ''' sets both before drawing uses them.
   ''' </summary>
   Private m_L0 As Double
   Private m_L1 As Double
#End Region

#Region " Constructors "

   Public Sub New()
   End Sub
   Public Sub New(ByVal h As Handle)
      MyBase.New(h)
   End Sub

#End Region

#Region " Overridables "
   Public Overrides ReadOnly Property TableName As String
      Get
         Return "StrangValve"
      End Get
   End Property

   Public Overrides ReadOnly Property NameOfType As String
      Get
         Return "Szelep"
      End Get
   End Property


   Protected Overrides Sub Init(ByVal ds As IndexDataSet)
      MyBase.Init(ds)
      Dim c0 As EquipmentConnection
      Dim c1 As EquipmentConnection
      Dim dia0 As Object
      Dim dia1 As Object
      ' A fresh list discards any connections MyBase.Init created, so after Init this valve has
      ' exactly these two.
      m_Connections = New List(Of PipeSystemConnection)
      c0 = New EquipmentConnection(Me, 0)
      c1 = New EquipmentConnection(Me, 1)
      m_L0 = ds.Fields.FieldByName("L0").Value
      ' A missing L1 makes the valve symmetric: L0 = 100 with no L1 puts the connections at
      ' (-100,0,0) and (100,0,0).
      If ds.Fields.FieldByName("L1").Value IsNot Nothing Then
         m_L1 = ds.Fields.FieldByName("L1").Value
      Else
         m_L1 = m_L0
      End If
      c0.Point = New Point3d(-m_L0, 0, 0)
      c1.Point = New Point3d(m_L1, 0, 0)
      c0.Vector = New Vector3d(-1, 0, 0)
      c1.Vector = New Vector3d(1, 0, 0)
      dia0 = ds.Fields.FieldByName("diameter0").Value
      ' A missing diameter0 leaves connection 0's diameter as its constructor set it; a missing
      ' diameter1 copies connection 0's value.
      If dia0 IsNot Nothing Then
         c0.Diameter = dia0.ToString
      End If
      dia1 = ds.Fields.FieldByName("diameter1").Value
      If dia1 IsNot Nothing Then
         c1.Diameter = dia1.ToString
      Else
         c1.Diameter = c0.Diameter
      End If
      ' Both ends are equipment-to-pipe-system connections with an undefined system.
      c0.ConnectionType = ConnectionTypes.EquipmentToPipeSystem
      c1.ConnectionType = ConnectionTypes.EquipmentToPipeSystem
      c0.SetValue("System", EquipmentSystemEnum.Undefined)
      c1.SetValue("System", EquipmentSystemEnum.Undefined)
      m_Connections.Add(c0)
      m_Connections.Add(c1)
   End Sub

#Disable Warning BC40007 ' Az "WrapperProperty" (az '"WeltaVex.Database.WrapperProperty" szerelvényében) az elavult "WeltaVex.Database.WrapperProperty.WrapperProperty(String, String, String, Boolean, String, Boolean, WrapperPropertyStructureFields, String, String)" tagot használja: "It is obsolete in favor of PropertyCollection usage."
   ''' <summary>
   ''' Fixed at False whatever the diameters; neither property here implements Insertable.
   ''' </summary>
   <WrapperProperty(Name:="Csőbe illeszthető",
                     Description:="Megmutatja hogy a fitting illeszthető ehhez a csőhöz",
              Category:="Geometria")>
   Public ReadOnly Property CanInsertToPipe As Boolean
#Enable Warning BC40007 ' Az "WrapperProperty" (az '"WeltaVex.Database.WrapperProperty" szerelvényében) az elavult "WeltaVex.Database.WrapperProperty.WrapperProperty(String, String, String, Boolean, String, Boolean, WrapperPropertyStructureFields, String, String)" tagot használja: "It is obsolete in favor of PropertyCollection usage."
      Get
         Return False
      End Get
   End Property

#Disable Warning BC40007 ' Az "WrapperProperty" (az '"WeltaVex.Database.WrapperProperty" szerelvényében) az elavult "WeltaVex.Database.WrapperProperty.WrapperProperty(String, String, String, Boolean, String, Boolean, WrapperPropertyStructureFields, String, String)" tagot használja: "It is obsolete in favor of PropertyCollection usage."
   <WrapperProperty(Name:="Szimmetrikus",
                    Description:="Ez az idom szimmetrikus?",
             Category:="Geometria")>
   Public ReadOnly Property InsertToPipeSymmetric As Boolean
#Enable Warning BC40007 ' Az "WrapperProperty" (az '"WeltaVex.Database.WrapperProperty" szerelvényében) az elavult "WeltaVex.Database.WrapperProperty.WrapperProperty(String, String, String, Boolean, String, Boolean, WrapperPropertyStructureFields, String, String)" tagot használja: "It is obsolete in favor of PropertyCollection usage."
      Get
         Return False
      End Get
   End Property

   ''' <summary>
   ''' Draws in local coordinates matching Init: connection 0 end at x = -L0, connection 1 end at x
   ''' = L1, radii taken from each connection's diameter.
   ''' </summary>
   Protected Overrides Sub CreateBlockTableRecord(ByVal btr As BlockTableRecord, ByVal doc As Autodesk.AutoCAD.ApplicationServices.Document)
      Dim C1, C2 As Circle
      Dim V, X1, X2 As Vector3d
      Dim flange0, flange1, drawing0, drawing1, centerline As Line
      Dim p00, p01, p02, p03 As Point3d
      Dim p10, p11, p12, p13 As Point3d
      Dim R0, R1 As Double
      Dim T0, T1, T2, T3 As Point3d
      Dim rot0, rot1 As Matrix3d

      V = m_Connections.Item(0).Vector
      X1 = New Vector3d(V.X, V.Y, 0)
      X2 = New Vector3d
      X2 = X1.RotateBy(-Math.PI / 2, New Vector3d(0, 0, 1))
      rot0 = New Matrix3d
      rot1 = New Matrix3d
      rot0 = Matrix3d.Rotation(X1.GetAngleTo(New Vector3d(1, 0, 0)), New Vector3d(0, 0, 1), m_Connections.Item(0).Point)
      rot1 = Matrix3d.Rotation(X1.GetAngleTo(m_Connections.Item(0).Vector), X2, m_Connections.Item(0).Point)

      R0 = m_Connections(0).DiameterNum / 2
      R1 = m_Connections(1).DiameterNum / 2
      ' Four points around each end circle in the YZ plane, in the order +Z, -Y, -Z, +Y.
      p00 = New Point3d(-m_L0, 0, R0)
      p01 = New Point3d(-m_L0, -R0, 0)
      p02 = New Point3d(-m_L0, 0, -R0)
      p03 = New Point3d(-m_L0, R0, 0)
      p10 = New Point3d(m_L1, 0, R1)
      p11 = New Point3d(m_L1, -R1, 0)
      p12 = New Point3d(m_L1, 0, -R1)
      p13 = New Point3d(m_L1, R1, 0)
      ' Each line joins a point on one end to the opposite point on the other, giving two crossed
      ' pairs in the XZ and XY planes that form the hourglass outline. For example, L0 = L1 = 100
      ' and diameter 50 give flange0 from (-100,0,25) to (100,0,-25).
      flange0 = New Line(p00, p12)
      ' ByBlock colour lets every entity take the colour of the block reference.
      flange0.Color = Color.FromColorIndex(ColorMethod.ByBlock, 0)
      WrapperCache.Instance.AddToBlockTableRecord(doc, btr, flange0)
      flange1 = New Line(p01, p13)
      flange1.Color = Color.FromColorIndex(ColorMethod.ByBlock, 0)
      WrapperCache.Instance.AddToBlockTableRecord(doc, btr, flange1)
      drawing0 = New Line(p02, p10)
      drawing0.Color = Color.FromColorIndex(ColorMethod.ByBlock, 0)
      WrapperCache.Instance.AddToBlockTableRecord(doc, btr, drawing0)
      drawing1 = New Line(p03, p11)
      drawing1.Color = Color.FromColorIndex(ColorMethod.ByBlock, 0)
      WrapperCache.Instance.AddToBlockTableRecord(doc, btr, drawing1)

      T0 = New Point3d(-m_L0, 0, 0)
      T1 = T0
      T2 = New Point3d(m_L1, 0, 0)

      ' Centerline joins the two connection points along the X axis.
      centerline = New Line(T0, T2)
      centerline.Color = Color.FromColorIndex(ColorMethod.ByBlock, 0)
      WrapperCache.Instance.AddToBlockTableRecord(doc, btr, centerline)
      T1 = New Point3d(-m_L0, 0, 0)
      ' End circles use each end's radius, with normal +X at x = -L0 and -X at x = L1.
      C1 = New Circle(T1, Vector3d.XAxis, R0)
      C1.Color = Color.FromColorIndex(ColorMethod.ByBlock, 0)
      WrapperCache.Instance.AddToBlockTableRecord(doc, btr, C1)
      T3 = New Point3d(m_L1, 0, 0)
      C2 = New Circle(T3, -Vector3d.XAxis, R1)
      C2.Color = Color.FromColorIndex(ColorMethod.ByBlock, 0)
      WrapperCache.Instance.AddToBlockTableRecord(doc, btr, C2)
   End Sub

#End Region

End Class
End Namespace
