' Equipment whose drawing comes from a block definition named by MainTypeId, which also serves as
' its type name. CreateBlockTableRecord finds or clones that definition from the template, places
' a reference at the origin, then draws a circle and a short stub at every connection. Init loads
' maxvelocity and isheight from the data row, SetValue fills the remaining fields by exact name,
' and UpdateConnections drops every connection point to the depth given by Height, so Height must
' be set before it is called.
Imports WeltaVex.Database.Table.Index
Imports WeltaVex.Database
Imports System
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Namespace Objects
Public Class RoofDrainPC
   Inherits WeltaVex.Objects.Equipment

#Region " Member variables "
   Private m_MaxVelocity As Double
   Private m_isHeight As Boolean
   ''' <summary>
   ''' Connection depth in mm, applied by UpdateConnections as a negative Z; 0 until SetValue
   ''' receives Height.
   ''' </summary>
   Private m_Height As Double
   ''' <summary>
   ''' Names both the block definition used for drawing and the value GetTypeName reports.
   ''' </summary>
   Private m_MainTypeId As String
   Private m_Name As String
   Private m_Emergency As Boolean

#End Region

#Region " Constructors "
   Public Sub New()
   End Sub
   Public Sub New(ByVal h As Handle)
      MyBase.New(h)
   End Sub

#End Region

#Region " Properties "
   <WrapperProperty(Category:="Fizikai",
                    Name:="Max. sebesség [m/s]",
                    Description:="Max. sebesség")>
   Public ReadOnly Property MaxVelocity As Double
      Get
         Return m_MaxVelocity
      End Get
   End Property

   <WrapperProperty(Category:="Fizikai",
                    Name:="Csatlakozás magassága megadható",
                    Description:="Csatlakozás magassága megadható")>
   Public ReadOnly Property IsHeight As Boolean
      Get
         Return m_isHeight
      End Get
   End Property

   <WrapperProperty(Category:="Fizikai",
                    Name:="Csatlakozás magassága [mm]",
                    Description:="Csatlakozás magassága")>
   Public ReadOnly Property Height As Double
      Get
         Return m_Height
      End Get
   End Property

   <WrapperProperty(Category:="Egyéb",
                    Name:="Név",
                    Description:="Megnevezés")>
   Public Property StrangName As String
      Get
         Return m_Name
      End Get
      Set(ByVal value As String)
         m_Name = value
      End Set
   End Property
   Public ReadOnly Property RoomNumber As String
      Get
         Return ""
      End Get
   End Property

   Public ReadOnly Property RoomName As String
      Get
         Return ""
      End Get
   End Property

   ''' <summary>
   ''' NFactorW and NFactor are both fixed at 0.
   ''' </summary>
   Public ReadOnly Property NFactorW As Double
      Get
         Return 0
      End Get
   End Property

   Public ReadOnly Property NFactor As Double
      Get
         Return 0
      End Get
   End Property

#Disable Warning BC40007 ' Az "WrapperProperty" (az '"WeltaVex.Database.WrapperProperty" szerelvényében) az elavult "WeltaVex.Database.WrapperProperty.WrapperProperty(String, String, String, Boolean, String, Boolean, WrapperPropertyStructureFields, String, String)" tagot használja: "It is obsolete in favor of PropertyCollection usage."
   <WrapperProperty(Visible:=False)>
   Public ReadOnly Property MainTypeId As String
#Enable Warning BC40007 ' Az "WrapperProperty" (az '"WeltaVex.Database.WrapperProperty" szerelvényében) az elavult "WeltaVex.Database.WrapperProperty.WrapperProperty(String, String, String, Boolean, String, Boolean, WrapperPropertyStructureFields, String, String)" tagot használja: "It is obsolete in favor of PropertyCollection usage."
      Get
         Return m_MainTypeId
      End Get
   End Property

#End Region

#Region " Overrides "
   ''' <summary>
   ''' Reports MainTypeId, so the type name is Nothing until SetValue sets it.
   ''' </summary>
   Protected Overrides Function GetTypeName() As String
      Return m_MainTypeId
   End Function

   Public Overrides ReadOnly Property TableName As String
      Get
         Return "RoofDrainPC"
      End Get
   End Property

   Protected Overrides Sub Init(ByVal ds As IndexDataSet)
      MyBase.Init(ds)
      m_MaxVelocity = ds.Fields.FieldByName("maxvelocity").Value
      m_isHeight = ds.Fields.FieldByName("isheight").Value
   End Sub

   ''' <summary>
   ''' Each key is compared exactly and case-sensitively; the flag is keyed as isHeight with a
   ''' lowercase i, and the name as StrangName.
   ''' </summary>
   Public Overrides Sub SetValue(ByVal name As String, ByVal value As Object)
      MyBase.SetValue(name, value)
      If name.Equals("MaxVelocity") Then
         m_MaxVelocity = value
      End If
      If name.Equals("isHeight") Then
         m_isHeight = value
      End If
      If name.Equals("Height") Then
         m_Height = value
      End If
      If name.Equals("MainTypeId") Then
         m_MainTypeId = value
      End If
      If name.Equals("StrangName") Then
         m_Name = value
      End If
      If name.Equals("EmergencyOverflowSystem") Then
         m_Emergency = value
      End If

   End Sub

   Protected Overrides Sub CreateBlockTableRecord(ByVal btr As Autodesk.AutoCAD.DatabaseServices.BlockTableRecord, ByVal doc As Autodesk.AutoCAD.ApplicationServices.Document)
      Dim h As BlockReference
      Dim bd As BlockTableRecord
      WeltaVex.Drawing.DrawingManager.Instance.IsDrawing()
      ' Lookup is by MainTypeId; a missing or erased definition is cloned from the template once
      ' and then looked up again.
      bd = WrapperCache.Instance.GetBlockTableRecord(doc, m_MainTypeId)
      'Ha nem létezik a blokk definíció, "lemásoljuk" a template blokk defnícióból
      If bd Is Nothing OrElse bd.IsErased Then
         WrapperCache.Instance.CloneBlockFromTemplate(doc, m_MainTypeId)
         bd = WrapperCache.Instance.GetBlockTableRecord(doc, m_MainTypeId)
      End If
      ' If the second lookup also fails, no reference is inserted, but the connection markers
      ' below are still drawn.
      If bd IsNot Nothing AndAlso Not bd.IsErased Then
         'Blokk referencia definiálása
         Dim pos As Point3d = New Point3d(0, 0, 0)
         h = New BlockReference(pos, bd.ObjectId)
         Using h
            WrapperCache.Instance.AddToBlockTableRecord(doc, btr, h)
         End Using
      End If
      ' Radius 45 circle on the HydraulicNodeBlock layer, lying in the XY plane around the
      ' connection point.
      For ix As Integer = 0 To ConnectionCount - 1
         ' rajzolunk egy kört a cső kezdete felé
         Using ci As Circle = New Circle(Me(ix).Point, Vector3d.ZAxis, 45)
            WeltaVex.Drawing.DrawingManager.Instance.SetLayer(ci, WeltaVex.Database.LayerEnum.HydraulicNodeBlock)
            WrapperCache.Instance.AddToBlockTableRecord(doc, btr, ci)
         End Using
         ' Stub runs 90 units back along the connection vector: a point at (0,0,0) with vector
         ' (1,0,0) gives a line ending at (-90,0,0).
         Using Li As Line = New Line(Me(ix).Point, Me(ix).Point - 90 * Me(ix).Vector)
            WeltaVex.Drawing.DrawingManager.Instance.SetLayer(Li, WeltaVex.Database.LayerEnum.HydraulicNodeBlock)
            WrapperCache.Instance.AddToBlockTableRecord(doc, btr, Li)
         End Using
      Next

   End Sub

#End Region

#Region " Update roof drain connctions "
   ''' <summary>
   ''' Keeps each connection's X and Y and sets Z to minus Height. For example, Height 150 moves
   ''' (10,20,0) to (10,20,-150). The new point is stored through the connection's SetValue.
   ''' </summary>
   Public Sub UpdateConnections()
      Dim p As Point3d

      For iX As Integer = 0 To ConnectionCount - 1
         With Me(iX).Point
            p = New Point3d(.X, Me(iX).Point.Y, -Height)
         End With
         Me(iX).SetValue("Point", p)
      Next
   End Sub
#End Region

End Class
End Namespace
