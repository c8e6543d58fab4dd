' Models a roof drain as equipment that points back at a Roof by handle. Correct and Unregister
' keep the two sides in step. Correct looks the roof up through WrapperCache and either registers
' this drain on it or clears the handle when the roof can no longer be found. Unregister removes
' the drain from its roof. RoofObject resolves the same handle for callers, with the lookup
' bracketed in a cache session. Init reads the kfactor column and SetValue picks up HeatingCable;
' the other values keep their defaults or come through their setters.
Imports System.Windows.Forms
Imports System.Math
Imports Autodesk.AutoCAD.ApplicationServices.Application
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Runtime
Imports System.Windows.Forms.DialogResult
Imports WeltaVex.Database
Imports WeltaVex.Database.Table.Index
Namespace Objects
Public Class RoofDrain
   Inherits Objects.Equipment
#Region " Member variables "
   ''' <summary>
   ''' Handle of the roof this drain belongs to; a zero value means no roof, which makes Correct
   ''' skip the lookup entirely.
   ''' </summary>
   Private m_Roof As Handle
   Private m_RoofDrainHeight As Int32

   'Fizikai adatok
   Private m_RainFlow As Double
   Private m_RoofDrainName As String
   Private m_EmergencyOverFlow As Boolean = False
   ''' <summary>
   ''' Stays 1 until Init overwrites it with the kfactor column.
   ''' </summary>
   Private m_KFactor As Double = 1
   Private m_HeatingCable As Integer

   Private m_Owner As Wrapper
   Private m_Index As Integer
#End Region

#Region " Constructors "

   Public Sub New()
   End Sub
   Public Sub New(ByVal h As Handle)
      MyBase.New(h)
   End Sub
   ''' <summary>
   ''' Records an owner and its position index instead of a drawing handle; no base constructor
   ''' taking a handle is called.
   ''' </summary>
   Public Sub New(ByVal aOwner As Wrapper, ByVal aIndex As Integer)
      m_Owner = aOwner : m_Index = aIndex
   End Sub
#End Region

#Region " Overridables "
   Protected Overrides Sub Init(ByVal ds As IndexDataSet)
      MyBase.Init(ds)
      m_KFactor = ds.Fields.FieldByName("kfactor").Value
   End Sub

   Public Overrides ReadOnly Property TableName As String
      Get
         Return "RoofDrain"
      End Get
   End Property


#End Region

   Public ReadOnly Property Owner As Wrapper
      Get
         Return m_Owner
      End Get
   End Property

   <WrapperProperty(Visible:=False)>
   Public Overloads Property Index As Integer
      Get
         Return m_Index
      End Get
      Set(ByVal value As Integer)
         m_Index = value
      End Set
   End Property

   <WrapperProperty(Category:="Fizikai",
                    Name:="Magasság",
                    Description:="Magasság")>
   Public ReadOnly Property RoofDrainHeight As Int32
      Get
         Return m_RoofDrainHeight
      End Get
   End Property

   <WrapperProperty(Category:="Fizikai",
                 Name:="Térfogatáram [l/s]",
                 Description:="Térfogatáram [l/s]")>
   Public Property RainFlow As Double
      Get
         Return m_RainFlow
      End Get
      Set(ByVal value As Double)
         m_RainFlow = value

      End Set
   End Property

   <WrapperProperty(Category:="Fizikai",
                 Name:="Vésztúlfolyó rendszer",
                 Description:="Vésztúlfolyó rendszer")>
   Public ReadOnly Property EmergencyOverFlow As Boolean
      Get
         Return m_EmergencyOverFlow
      End Get
   End Property


   <WrapperProperty(Category:="Egyéb",
                 Name:="Név",
                 Description:="Név")>
   Public Property RoofDrainName As String
      Get
         Return m_RoofDrainName
      End Get
      Set(ByVal value As String)
         m_RoofDrainName = value

      End Set
   End Property

   <WrapperProperty(Category:="Fizikai",
                   Name:="Zeta",
                   Description:="Idom Zeta értéke")>
   Public ReadOnly Property KFactor As Double
      Get
         Return m_KFactor
      End Get
   End Property

   ''' <summary>
   ''' Non-zero when the drain has a heating cable.
   ''' </summary>
   <WrapperProperty(Category:="Fizikai",
                 Name:="Fűtőkábel",
                 Description:="Fűtőkábel")>
   Public ReadOnly Property HeatingCable As Integer
      Get
         Return m_HeatingCable
      End Get
   End Property

   Public Overrides Sub SetValue(ByVal name As String, ByVal value As Object)
      MyBase.SetValue(name, value)
      ' Exact, case-sensitive match on the name; the value is converted implicitly to Integer, so
      ' a non-numeric value throws.
      If name.Equals("HeatingCable") Then m_HeatingCable = value
   End Sub


#Region " Fitting visszaorlvasás"
#Disable Warning BC40007 ' Az "WrapperProperty" (az '"WeltaVex.Database.WrapperProperty" szerelvényében) az elavult "WeltaVex.Database.WrapperProperty.WrapperProperty(String, String, String, Boolean, String, Boolean, WrapperPropertyStructureFields, String, String)" tagot használja: "It is obsolete in favor of PropertyCollection usage."
   <WrapperProperty(Visible:=True)>
   Public ReadOnly Property Roof As Handle
#Enable Warning BC40007 ' Az "WrapperProperty" (az '"WeltaVex.Database.WrapperProperty" szerelvényében) az elavult "WeltaVex.Database.WrapperProperty.WrapperProperty(String, String, String, Boolean, String, Boolean, WrapperPropertyStructureFields, String, String)" tagot használja: "It is obsolete in favor of PropertyCollection usage."
      Get
         Return m_Roof
      End Get
   End Property

   Public ReadOnly Property RoofObject As Roof
      Get
         ' StartCache and EndCache bracket the lookup, and the Finally makes EndCache run on the
         ' early return as well as on an exception.
         WrapperCache.Instance.StartCache(WeltaVex.Drawing.DrawingManager.Instance.Document)
         Try
            ' TryCast yields Nothing when the handle resolves to something other than a Roof, so
            ' callers receive Nothing instead of an exception.
            Dim roofObj As Roof = TryCast(WrapperCache.Instance.Retrieve(WeltaVex.Drawing.DrawingManager.Instance.Document, Me.Roof, False), Roof)
            If roofObj IsNot Nothing Then
               Return roofObj
            End If
            Return Nothing
         Finally
            WrapperCache.Instance.EndCache(WeltaVex.Drawing.DrawingManager.Instance.Document)
         End Try
      End Get
   End Property
#End Region

   ''' <summary>
   ''' Always returns an empty string, as does RoomName.
   ''' </summary>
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

#Region " Roof kitakarása "
   ''' <summary>
   ''' Resolves the roof in the given document, removes this drain from it and marks the roof
   ''' modified; a handle that does not resolve to a Roof leaves everything untouched.
   ''' </summary>
   Public Sub Unregister(ByVal doc As autodesk.autocad.ApplicationServices.Document)
      Dim roofObj As Roof

      roofObj = TryCast(WrapperCache.Instance.Retrieve(doc, Me.Roof, False), Roof)
      If roofObj IsNot Nothing Then

         roofObj.EraseRoofDrain(Me)
         roofObj.Modified(doc)

      End If
   End Sub
#End Region

   ''' <summary>
   ''' Base correction runs first, then the roof link is repaired in one of two ways.
   ''' </summary>
   Public Overrides Sub Correct(ByVal doc As autodesk.autocad.ApplicationServices.Document)
      Dim roofObj As Roof

      MyBase.Correct(doc)
      If Me.Roof.Value <> 0 Then
         roofObj = TryCast(WrapperCache.Instance.Retrieve(doc, Me.Roof, False), Roof)
         If roofObj IsNot Nothing Then
            ' Roof found: re-register this drain on it and mark the roof modified.
            roofObj.SetRoofDrain(Me)
            roofObj.Modified(doc)
         Else
            ' Roof not resolvable: pass 0 for Roof and mark this drain modified.
            SetValue("Roof", 0)
            Modified(doc)
         End If
      End If
   End Sub

End Class
End Namespace
