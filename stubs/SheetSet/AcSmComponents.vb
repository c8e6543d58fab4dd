' Stands in for the host's sheet-set components: the sheet set, its subsets and sheets, their
' enumerator and object ids. Each component writes itself, with its children in order, as an XML
' element named after its type.

Namespace Global.ACSMCOMPONENTS19Lib

Friend MustInherit Class AcSmComponentClass
    Implements IAcSmComponent, IAcSmObjectId

    Protected ReadOnly Db As AcSmDatabaseClass
    Private ReadOnly m_TypeName As String
    Private m_Handle As String
    Friend Name As String = ""
    Friend Desc As String = ""
    Private ReadOnly m_Bag As New AcSmCustomPropertyBagClass

    Protected Sub New(ByVal db As AcSmDatabaseClass, ByVal typeName As String)
        Me.Db = db
        m_TypeName = typeName
        m_Handle = db.NewHandle()
    End Sub

    Public Function GetTypeName() As String Implements IAcSmComponent.GetTypeName
        Return m_TypeName
    End Function

    ' The component is its own object id.
    Public Function GetObjectId() As IAcSmObjectId Implements IAcSmComponent.GetObjectId
        Return Me
    End Function

    Public Function GetHandle() As String Implements IAcSmObjectId.GetHandle
        Return m_Handle
    End Function

    Public Function GetName() As String Implements IAcSmComponent.GetName
        Return Name
    End Function

    ''' <summary>
    ''' The host refuses changes to a sheet set database that is not locked, but no lock is checked
    ''' here or in the other setters.
    ''' </summary>
    Public Sub SetName(ByVal name As String) Implements IAcSmComponent.SetName
        Me.Name = name
    End Sub

    Public Function GetCustomPropertyBag() As AcSmCustomPropertyBag Implements IAcSmComponent.GetCustomPropertyBag
        Return m_Bag
    End Function

    Friend Overridable Function Write(ByVal doc As System.Xml.XmlDocument) As System.Xml.XmlElement
        Dim e As System.Xml.XmlElement = doc.CreateElement(m_TypeName)
        e.SetAttribute("handle", m_Handle)
        e.SetAttribute("name", Name)
        e.SetAttribute("desc", Desc)
        m_Bag.Write(e)
        Return e
    End Function

    Friend Overridable Sub Read(ByVal e As System.Xml.XmlElement)
        m_Handle = e.GetAttribute("handle")
        Name = e.GetAttribute("name")
        Desc = e.GetAttribute("desc")
        m_Bag.Read(e)
    End Sub
End Class

Friend Class AcSmSubsetClass
    Inherits AcSmComponentClass
    Implements AcSmSubset

    Private ReadOnly m_Parent As AcSmSubsetClass
    Private ReadOnly m_Children As New List(Of AcSmComponentClass)
    Private m_Location As AcSmFileReferenceClass
    Private m_Template As AcSmAcDbLayoutReferenceClass

    Friend Sub New(ByVal db As AcSmDatabaseClass, ByVal parent As AcSmSubsetClass, Optional ByVal typeName As String = "AcSmSubset")
        MyBase.New(db, typeName)
        m_Parent = parent
    End Sub

    Public Function GetDesc() As String Implements IAcSmSubset.GetDesc
        Return Desc
    End Function

    Public Sub SetDesc(ByVal desc As String) Implements IAcSmSubset.SetDesc
        Me.Desc = desc
    End Sub

    Public Function GetNewSheetLocation() As AcSmFileReference Implements IAcSmSubset.GetNewSheetLocation
        Return m_Location
    End Function

    Public Sub SetNewSheetLocation(ByVal fileRef As IAcSmFileReference) Implements IAcSmSubset.SetNewSheetLocation
        m_Location = fileRef
    End Sub

    Public Function GetDefDwtLayout() As AcSmAcDbLayoutReference Implements IAcSmSubset.GetDefDwtLayout
        Return m_Template
    End Function

    Public Sub SetDefDwtLayout(ByVal layoutRef As IAcSmAcDbLayoutReference) Implements IAcSmSubset.SetDefDwtLayout
        m_Template = layoutRef
    End Sub

    ''' <summary>
    ''' The sheet's drawing is named after the sheet in the new sheet location, and is copied from
    ''' the default template when that file exists. Both settings come from the nearest subset
    ''' that has them.
    ''' </summary>
    Public Function AddNewSheet(ByVal name As String, ByVal desc As String) As AcSmSheet Implements IAcSmSubset.AddNewSheet
        Dim sheet As New AcSmSheetClass(Db)
        sheet.Name = name
        sheet.Desc = desc
        Dim s As AcSmSubsetClass = Me
        While s IsNot Nothing AndAlso s.m_Location Is Nothing
            s = s.m_Parent
        End While
        If s IsNot Nothing Then sheet.Layout.FileName = System.IO.Path.Combine(s.m_Location.FileName, name & ".dwg")
        s = Me
        While s IsNot Nothing AndAlso s.m_Template Is Nothing
            s = s.m_Parent
        End While
        If s IsNot Nothing Then
            sheet.Layout.Name = s.m_Template.Name
            If System.IO.File.Exists(s.m_Template.FileName) AndAlso Not System.IO.File.Exists(sheet.Layout.FileName) Then
                System.IO.File.Copy(s.m_Template.FileName, sheet.Layout.FileName)
            End If
        End If
        m_Children.Add(sheet)
        Return sheet
    End Function

    ''' <summary>
    ''' Moves the component before beforeComponent, or to the end when that is Nothing.
    ''' </summary>
    Public Sub InsertComponent(ByVal newComponent As IAcSmComponent, ByVal beforeComponent As IAcSmComponent) Implements IAcSmSubset.InsertComponent
        m_Children.Remove(newComponent)
        Dim i As Integer = If(beforeComponent Is Nothing, -1, m_Children.IndexOf(beforeComponent))
        If i < 0 Then m_Children.Add(newComponent) Else m_Children.Insert(i, newComponent)
    End Sub

    Public Sub RemoveSheet(ByVal sheet As IAcSmSheet) Implements IAcSmSubset.RemoveSheet
        m_Children.Remove(sheet)
    End Sub

    Public Function CreateSubset(ByVal name As String, ByVal desc As String) As AcSmSubset Implements IAcSmSubset.CreateSubset
        Dim subset As New AcSmSubsetClass(Db, Me)
        subset.Name = name
        subset.Desc = desc
        m_Children.Add(subset)
        Return subset
    End Function

    Public Sub RemoveSubset(ByVal subset As IAcSmSubset) Implements IAcSmSubset.RemoveSubset
        m_Children.Remove(subset)
    End Sub

    ''' <summary>
    ''' The enumerator walks a copy of the children, so removing one while enumerating is safe.
    ''' </summary>
    Public Function GetSheetEnumerator() As IAcSmEnumComponent Implements IAcSmSubset.GetSheetEnumerator
        Return New AcSmEnumComponentClass(m_Children.ToArray())
    End Function

    Friend Overrides Function Write(ByVal doc As System.Xml.XmlDocument) As System.Xml.XmlElement
        Dim e As System.Xml.XmlElement = MyBase.Write(doc)
        If m_Location IsNot Nothing Then e.AppendChild(m_Location.Write(doc, "location"))
        If m_Template IsNot Nothing Then e.AppendChild(m_Template.Write(doc, "template"))
        For Each c As AcSmComponentClass In m_Children
            e.AppendChild(c.Write(doc))
        Next
        Return e
    End Function

    Friend Overrides Sub Read(ByVal e As System.Xml.XmlElement)
        MyBase.Read(e)
        For Each c As System.Xml.XmlElement In e.SelectNodes("*")
            Dim child As AcSmComponentClass = Nothing
            Select Case c.Name
                Case "location"
                    m_Location = New AcSmFileReferenceClass
                    m_Location.Read(c)
                Case "template"
                    m_Template = New AcSmAcDbLayoutReferenceClass
                    m_Template.Read(c)
                Case "AcSmSubset"
                    child = New AcSmSubsetClass(Db, Me)
                Case "AcSmSheet"
                    child = New AcSmSheetClass(Db)
            End Select
            If child IsNot Nothing Then
                child.Read(c)
                m_Children.Add(child)
            End If
        Next
    End Sub
End Class

Friend Class AcSmSheetSetClass
    Inherits AcSmSubsetClass
    Implements AcSmSheetSet

    Friend Sub New(ByVal db As AcSmDatabaseClass)
        MyBase.New(db, Nothing, "AcSmSheetSet")
    End Sub
End Class

Friend Class AcSmSheetClass
    Inherits AcSmComponentClass
    Implements AcSmSheet

    Private m_Title As String = ""
    Private m_Number As String = ""
    Friend ReadOnly Layout As New AcSmAcDbLayoutReferenceClass

    Friend Sub New(ByVal db As AcSmDatabaseClass)
        MyBase.New(db, "AcSmSheet")
    End Sub

    Public Function GetDesc() As String Implements IAcSmSheet.GetDesc
        Return Desc
    End Function

    Public Sub SetTitle(ByVal title As String) Implements IAcSmSheet.SetTitle
        m_Title = title
    End Sub

    Public Sub SetNumber(ByVal number As String) Implements IAcSmSheet.SetNumber
        m_Number = number
    End Sub

    Public Function GetLayout() As AcSmAcDbLayoutReference Implements IAcSmSheet.GetLayout
        Return Layout
    End Function

    Friend Overrides Function Write(ByVal doc As System.Xml.XmlDocument) As System.Xml.XmlElement
        Dim e As System.Xml.XmlElement = MyBase.Write(doc)
        e.SetAttribute("title", m_Title)
        e.SetAttribute("number", m_Number)
        e.AppendChild(Layout.Write(doc, "layout"))
        Return e
    End Function

    Friend Overrides Sub Read(ByVal e As System.Xml.XmlElement)
        MyBase.Read(e)
        m_Title = e.GetAttribute("title")
        m_Number = e.GetAttribute("number")
        Layout.Read(e.Item("layout"))
    End Sub
End Class

Friend Class AcSmEnumComponentClass
    Implements IAcSmEnumComponent

    Private ReadOnly m_Items As AcSmComponentClass()
    Private m_Index As Integer

    Friend Sub New(ByVal items As AcSmComponentClass())
        m_Items = items
    End Sub

    Public Function [Next]() As IAcSmComponent Implements IAcSmEnumComponent.Next
        If m_Index >= m_Items.Length Then Return Nothing
        m_Index += 1
        Return m_Items(m_Index - 1)
    End Function
End Class

End Namespace
