' Stands in for the host's sheet-set file references, layout references and custom property
' bags and values (the classes behind New AcSmFileReference, AcSmAcDbLayoutReference and
' AcSmCustomPropertyValue).

Namespace Global.ACSMCOMPONENTS19Lib

Friend Class AcSmFileReferenceClass
    Implements AcSmFileReference

    Friend FileName As String = ""

    ''' <summary>
    ''' Empty here; in the host this makes pOwner the owner of the new reference.
    ''' </summary>
    Public Sub InitNew(ByVal pOwner As IAcSmPersist) Implements IAcSmFileReference.InitNew
    End Sub

    Public Sub SetFileName(ByVal pValue As String) Implements IAcSmFileReference.SetFileName
        FileName = pValue
    End Sub

    Friend Overridable Function Write(ByVal doc As System.Xml.XmlDocument, ByVal tag As String) As System.Xml.XmlElement
        Dim e As System.Xml.XmlElement = doc.CreateElement(tag)
        e.SetAttribute("file", FileName)
        Return e
    End Function

    Friend Overridable Sub Read(ByVal e As System.Xml.XmlElement)
        FileName = e.GetAttribute("file")
    End Sub
End Class

Friend Class AcSmAcDbLayoutReferenceClass
    Inherits AcSmFileReferenceClass
    Implements AcSmAcDbLayoutReference

    Friend Name As String = ""

    Public Function GetFileName() As String Implements IAcSmAcDbLayoutReference.GetFileName
        Return FileName
    End Function

    Public Sub SetName(ByVal name As String) Implements IAcSmAcDbLayoutReference.SetName
        Me.Name = name
    End Sub

    Friend Overrides Function Write(ByVal doc As System.Xml.XmlDocument, ByVal tag As String) As System.Xml.XmlElement
        Dim e As System.Xml.XmlElement = MyBase.Write(doc, tag)
        e.SetAttribute("name", Name)
        Return e
    End Function

    Friend Overrides Sub Read(ByVal e As System.Xml.XmlElement)
        MyBase.Read(e)
        Name = e.GetAttribute("name")
    End Sub
End Class

''' <summary>
''' Properties are kept in the order they were first set. A value is written with its type code
''' and read back as the same type; a missing property is Nothing.
''' </summary>
Friend Class AcSmCustomPropertyBagClass
    Implements AcSmCustomPropertyBag

    Private ReadOnly m_Props As New Dictionary(Of String, AcSmCustomPropertyValueClass)

    Public Function GetProperty(ByVal name As String) As AcSmCustomPropertyValue Implements IAcSmCustomPropertyBag.GetProperty
        Dim value As AcSmCustomPropertyValueClass = Nothing
        m_Props.TryGetValue(name, value)
        Return value
    End Function

    Public Sub SetProperty(ByVal name As String, ByVal value As AcSmCustomPropertyValue) Implements IAcSmCustomPropertyBag.SetProperty
        m_Props(name) = value
    End Sub

    Friend Sub Write(ByVal owner As System.Xml.XmlElement)
        For Each kv As KeyValuePair(Of String, AcSmCustomPropertyValueClass) In m_Props
            Dim e As System.Xml.XmlElement = owner.OwnerDocument.CreateElement("prop")
            e.SetAttribute("name", kv.Key)
            e.SetAttribute("flags", CInt(kv.Value.Flags).ToString())
            If kv.Value.Value IsNot Nothing Then
                Dim code As TypeCode = Type.GetTypeCode(kv.Value.Value.GetType())
                e.SetAttribute("type", code.ToString())
                e.InnerText = Convert.ToString(Convert.ChangeType(kv.Value.Value, code), Globalization.CultureInfo.InvariantCulture)
            End If
            owner.AppendChild(e)
        Next
    End Sub

    Friend Sub Read(ByVal owner As System.Xml.XmlElement)
        For Each e As System.Xml.XmlElement In owner.SelectNodes("prop")
            Dim value As New AcSmCustomPropertyValueClass
            value.Flags = CInt(e.GetAttribute("flags"))
            If e.HasAttribute("type") Then
                value.Value = Convert.ChangeType(e.InnerText, [Enum].Parse(GetType(TypeCode), e.GetAttribute("type")), Globalization.CultureInfo.InvariantCulture)
            End If
            m_Props(e.GetAttribute("name")) = value
        Next
    End Sub
End Class

Friend Class AcSmCustomPropertyValueClass
    Implements AcSmCustomPropertyValue

    Friend Flags As PropertyFlags
    Friend Value As Object

    ''' <summary>
    ''' Empty here as well; in the host this makes owner the owner of the new value.
    ''' </summary>
    Public Sub InitNew(ByVal owner As IAcSmPersist) Implements IAcSmCustomPropertyValue.InitNew
    End Sub

    Public Sub SetFlags(ByVal flags As PropertyFlags) Implements IAcSmCustomPropertyValue.SetFlags
        Me.Flags = flags
    End Sub

    Public Sub SetValue(ByVal value As Object) Implements IAcSmCustomPropertyValue.SetValue
        Me.Value = value
    End Sub

    Public Function GetValue() As Object Implements IAcSmCustomPropertyValue.GetValue
        Return Value
    End Function
End Class

End Namespace
