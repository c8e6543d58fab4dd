Option Compare Text
Imports WeltaVex.Database.Table.Index
Imports WeltaVex.Database
Imports Autodesk.AutoCAD.DatabaseServices

Namespace Objects
''' <summary>
''' Two-connection fitting. It can be inserted into a pipe only when both connection diameters are
''' equal.
''' </summary>
Public Class Coupling
   Inherits Objects.Fitting
   Implements Objects.Insertable

#Region " Member variables "
   Private m_CanInsertToPipe As Boolean
   Private m_InsertToPipeConnection As Integer
   Private m_InsertToPipeSymmetric As Boolean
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
         Return "Coupling"
      End Get
   End Property

   Public Overrides ReadOnly Property NameOfType As String
      Get
         Return "Toldó"
      End Get
   End Property


#Disable Warning BC40007 ' Az "WrapperProperty" (az '"WeltaVex.Database.WrapperProperty" szerelvényében) az elavult "WeltaVex.Database.WrapperProperty.WrapperProperty(String, String, String, Boolean, String, Boolean, WrapperPropertyStructureFields, String, String)" tagot használja: "It is obsolete in favor of PropertyCollection usage."
   ''' <summary>
   ''' Diameter1, Length1 and Connectivity1 expose the stored values of connection 1.
   ''' </summary>
   <WrapperProperty(Name:="Átmérő1 [mm]",
                     Description:="1 ssz. kapcsolat átmérője",
                     Category:="Kapcsolatok")>
   Public ReadOnly Property Diameter1 As String
#Enable Warning BC40007 ' Az "WrapperProperty" (az '"WeltaVex.Database.WrapperProperty" szerelvényében) az elavult "WeltaVex.Database.WrapperProperty.WrapperProperty(String, String, String, Boolean, String, Boolean, WrapperPropertyStructureFields, String, String)" tagot használja: "It is obsolete in favor of PropertyCollection usage."
      Get
         Return m_Diameter1
      End Get
   End Property

#Disable Warning BC40007 ' Az "WrapperProperty" (az '"WeltaVex.Database.WrapperProperty" szerelvényében) az elavult "WeltaVex.Database.WrapperProperty.WrapperProperty(String, String, String, Boolean, String, Boolean, WrapperPropertyStructureFields, String, String)" tagot használja: "It is obsolete in favor of PropertyCollection usage."
   <WrapperProperty(Name:="Hossz1 [mm]",
                     Description:="1 ssz. kapcsolat hossza",
                     Category:="Kapcsolatok")>
   Public ReadOnly Property Length1 As Double
#Enable Warning BC40007 ' Az "WrapperProperty" (az '"WeltaVex.Database.WrapperProperty" szerelvényében) az elavult "WeltaVex.Database.WrapperProperty.WrapperProperty(String, String, String, Boolean, String, Boolean, WrapperPropertyStructureFields, String, String)" tagot használja: "It is obsolete in favor of PropertyCollection usage."
      Get
         Return m_Length1
      End Get
   End Property

#Disable Warning BC40007 ' Az "WrapperProperty" (az '"WeltaVex.Database.WrapperProperty" szerelvényében) az elavult "WeltaVex.Database.WrapperProperty.WrapperProperty(String, String, String, Boolean, String, Boolean, WrapperPropertyStructureFields, String, String)" tagot használja: "It is obsolete in favor of PropertyCollection usage."
   <WrapperProperty(Name:="Kapcsolódás1",
                    Description:="1 ssz. kapcsolat csatlakozása",
           Category:="Kapcsolatok",
                     Domain:="Connectivity")>
   Public ReadOnly Property Connectivity1 As Integer
#Enable Warning BC40007 ' Az "WrapperProperty" (az '"WeltaVex.Database.WrapperProperty" szerelvényében) az elavult "WeltaVex.Database.WrapperProperty.WrapperProperty(String, String, String, Boolean, String, Boolean, WrapperPropertyStructureFields, String, String)" tagot használja: "It is obsolete in favor of PropertyCollection usage."
      Get
         Return m_Connectivity1
      End Get
   End Property

#Disable Warning BC40007 ' Az "WrapperProperty" (az '"WeltaVex.Database.WrapperProperty" szerelvényében) az elavult "WeltaVex.Database.WrapperProperty.WrapperProperty(String, String, String, Boolean, String, Boolean, WrapperPropertyStructureFields, String, String)" tagot használja: "It is obsolete in favor of PropertyCollection usage."
   <WrapperProperty(Name:="Csőbe illeszthető",
                     Description:="Megmutatja hogy a fitting illeszthető ehhez a csőhöz",
              Category:="Geometria")>
   Public ReadOnly Property CanInsertToPipe As Boolean Implements Objects.Insertable.CanInsertToPipe
#Enable Warning BC40007 ' Az "WrapperProperty" (az '"WeltaVex.Database.WrapperProperty" szerelvényében) az elavult "WeltaVex.Database.WrapperProperty.WrapperProperty(String, String, String, Boolean, String, Boolean, WrapperPropertyStructureFields, String, String)" tagot használja: "It is obsolete in favor of PropertyCollection usage."
      Get
         Return m_CanInsertToPipe
      End Get
   End Property

#Disable Warning BC40007 ' Az "WrapperProperty" (az '"WeltaVex.Database.WrapperProperty" szerelvényében) az elavult "WeltaVex.Database.WrapperProperty.WrapperProperty(String, String, String, Boolean, String, Boolean, WrapperPropertyStructureFields, String, String)" tagot használja: "It is obsolete in favor of PropertyCollection usage."
   <WrapperProperty(Name:="Ellentétes kapcsolat",
                     Description:="Megmutatja melyik a 0 ssz. végpont ellentétes végpontja",
              Category:="Geometria")>
   Public ReadOnly Property InsertToPipeConnection As Integer Implements Objects.Insertable.InsertToPipeConnection
#Enable Warning BC40007 ' Az "WrapperProperty" (az '"WeltaVex.Database.WrapperProperty" szerelvényében) az elavult "WeltaVex.Database.WrapperProperty.WrapperProperty(String, String, String, Boolean, String, Boolean, WrapperPropertyStructureFields, String, String)" tagot használja: "It is obsolete in favor of PropertyCollection usage."
      Get
         Return m_InsertToPipeConnection
      End Get
   End Property

#Disable Warning BC40007 ' Az "WrapperProperty" (az '"WeltaVex.Database.WrapperProperty" szerelvényében) az elavult "WeltaVex.Database.WrapperProperty.WrapperProperty(String, String, String, Boolean, String, Boolean, WrapperPropertyStructureFields, String, String)" tagot használja: "It is obsolete in favor of PropertyCollection usage."
   <WrapperProperty(Name:="Szimmetrikus",
                    Description:="Ez az idom szimmetrikus?",
             Category:="Geometria")>
   Public ReadOnly Property InsertToPipeSymmetric As Boolean Implements Objects.Insertable.InsertToPipeSymmetric
#Enable Warning BC40007 ' Az "WrapperProperty" (az '"WeltaVex.Database.WrapperProperty" szerelvényében) az elavult "WeltaVex.Database.WrapperProperty.WrapperProperty(String, String, String, Boolean, String, Boolean, WrapperPropertyStructureFields, String, String)" tagot használja: "It is obsolete in favor of PropertyCollection usage."
      Get
         Return m_InsertToPipeSymmetric
      End Get
   End Property

   Protected Overrides Sub Init(ByVal ds As IndexDataSet)
      MyBase.Init(ds)
      ' Connection 1 is created after the base Init and before the diameter test that reads
      ' Diameter1.
      CreateConnection(ds, 1, 180)
      ' With equal diameters the coupling is insertable, connection 1 is the end opposite
      ' connection 0, and symmetry comes from the catalogue "symmetric" field.
      If Diameter0 = Diameter1 Then
         m_CanInsertToPipe = True
         m_InsertToPipeConnection = 1
         m_InsertToPipeSymmetric = ds.Fields.FieldByName("symmetric").Value
      Else
         ' Only the insertable flag is reset. InsertToPipeConnection and InsertToPipeSymmetric
         ' keep their current values, which are 0 and False on a new instance.
         m_CanInsertToPipe = False
      End If
   End Sub


   ''' <summary>
   ''' The base stores the value first, then the three insertion fields are mirrored. String.Equals
   ''' compares ordinally and is not affected by Option Compare Text, so the names must match case
   ''' exactly.
   ''' </summary>
   Public Overrides Sub SetValue(ByVal name As String, ByVal value As Object)
      MyBase.SetValue(name, value)
      If String.Equals(name, "CanInsertToPipe") Then
         m_CanInsertToPipe = value
      End If
      If String.Equals(name, "InsertToPipeConnection") Then
         m_InsertToPipeConnection = value
      End If
      If String.Equals(name, "InsertToPipeSymmetric") Then
         m_InsertToPipeSymmetric = value
      End If
   End Sub

#End Region

End Class
End Namespace
