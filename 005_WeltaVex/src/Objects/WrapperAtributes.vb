' Attributes that mark properties of wrapper objects; AttributeUsage restricts each of them to
' properties. WrapperPropertyAttribute carries per-property metadata, seen on Wrapper's Number and
' Comment properties as category, display name and description, plus visibility, domain, storage
' and digit settings. WrapperObjectAttribute carries no data, and the two list attributes hold
' count strings. They only store what they receive and do no checking.
Option Compare Text

Namespace Objects

  ' Jelzésadó attribútum: Indikálja, hogy jelentése van a tulajdonságnak
  <AttributeUsage(AttributeTargets.Property)> _
  Public NotInheritable Class WrapperPropertyAttribute
    Inherits Attribute
    ''' <summary>
    ''' Each field is filled by the constructor and can be replaced afterwards through its matching
    ''' public property.
    ''' </summary>
    Private m_Category As String
    Private m_Name, m_Description As String
    Private m_Visible As Boolean
    Private m_Domain As String
    Private m_DomainBaseFld As String
    Private m_DomainNameFld As String
    Private m_Store As Boolean
    Private m_Digits As Integer

    ' Az attribútum konstruktora
    Sub New(Optional ByVal Category As String = "", Optional ByVal Name As String = "", Optional ByVal Description As String = "", _
            Optional ByVal Visible As Boolean = True, Optional Domain As String = "", Optional ByVal Store As Boolean = True, _
            Optional ByVal Digits As Integer = 4, Optional DomainBaseFld As String = "", Optional DomainNameFld As String = "")

      ' When an argument is omitted, the strings stay empty, Visible and Store are True, and
      ' Digits is 4.
      m_Category = Category
      m_Name = Name
      m_Description = Description
      ' Visible and Store default to True, so a property is affected only when the attribute
      ' explicitly passes False.
      m_Visible = Visible
      m_Domain = Domain
      m_Store = Store
      ' Digits is stored unchecked, so zero or a negative number is kept as given.
      m_Digits = Digits
      m_DomainBaseFld = DomainBaseFld
      m_DomainNameFld = DomainNameFld
    End Sub

    Public Property Category() As String
      Get
        Return m_Category
      End Get
      Set(ByVal Value As String)
        m_Category = Value
      End Set
    End Property

    Public Property Name() As String
      Get
        Return m_Name
      End Get
      Set(ByVal Value As String)
        m_Name = Value
      End Set
    End Property

    Public Property Description() As String
      Get
        Return m_Description
      End Get
      Set(ByVal Value As String)
        m_Description = Value
      End Set
    End Property

    Public Property Visible() As Boolean
      Get
        Return m_Visible
      End Get
      Set(ByVal Value As Boolean)
        m_Visible = Value
      End Set
    End Property

    Public Property Domain() As String
      Get
        Return m_Domain
      End Get
      Set(ByVal Value As String)
        m_Domain = Value
      End Set
    End Property


    Public Property DomainBaseFld() As String
      Get
        Return m_DomainBaseFld
      End Get
      Set(ByVal Value As String)
        m_DomainBaseFld = Value
      End Set
    End Property


    Public Property DomainNameFld() As String
      Get
        Return m_DomainNameFld
      End Get
      Set(ByVal Value As String)
        m_DomainNameFld = Value
      End Set
    End Property

    Public Property Store() As Boolean
      Get
        Return m_Store
      End Get
      Set(ByVal Value As Boolean)
        m_Store = Value
      End Set
    End Property

    Public Property Digits() As Integer
      Get
        Return m_Digits
      End Get
      Set(ByVal Value As Integer)
        m_Digits = Value
      End Set
    End Property
  End Class

  ' Objektumot tartalmazó tulajdonságok attribútuma
  <AttributeUsage(AttributeTargets.Property)> _
  Public NotInheritable Class WrapperObjectAttribute
    Inherits Attribute
    ' Az attribútum konstruktora
    Sub New()
    End Sub
  End Class

  ' Objektumot tartalmazó lista attribútuma
  <AttributeUsage(AttributeTargets.Property)> _
  Public NotInheritable Class WrapperObjectListAttribute
    Inherits Attribute
    ''' <summary>
    ''' Kept as a String exactly as passed, with no parsing or validation.
    ''' </summary>
    Private m_Count As String

    ' Az attribútum konstruktora
    Sub New(ByVal Count As String)
      ' Count has no default, so every use of this attribute must supply it.
      m_Count = Count
    End Sub

    Public Property Count() As String
      Get
        Return m_Count
      End Get
      Set(ByVal Value As String)
        m_Count = Value
      End Set
    End Property

  End Class
  
  ' Kibővített Objektumot tartalmazó lista attribútuma
  <AttributeUsage(AttributeTargets.Property)> _
  Public NotInheritable Class WrapperObjectExtListAttribute
    Inherits Attribute
    ''' <summary>
    ''' Both counts are Strings stored unchanged; nothing here relates MaxCount to Count.
    ''' </summary>
    Private m_Count As String
    Private m_MaxCount As String

    ' Az attribútum konstruktora
    Sub New(ByVal Count As String, ByVal MaxCount As String)
      ' Both arguments are required, and an empty string is stored like any other value.
      m_Count = Count
      m_MaxCount = MaxCount
    End Sub

    Public Property Count() As String
      Get
        Return m_Count
      End Get
      Set(ByVal Value As String)
        m_Count = Value
      End Set
    End Property


    Public Property MaxCount() As String
      Get
        Return m_MaxCount
      End Get
      Set(ByVal Value As String)
        m_MaxCount = Value
      End Set
    End Property

  End Class

End Namespace
