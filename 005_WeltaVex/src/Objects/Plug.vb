' Models an end cap that keeps only the connection 0 created by Fitting.Init, since its Init adds
' no further ends. It adds a hidden flag read from the data set and restorable through SetValue.
Imports Autodesk.AutoCAD.DatabaseServices
Imports WeltaVex.Database
Imports Autodesk.AutoCAD.ApplicationServices

Namespace Objects
    Public Class Plug
        Inherits Fitting
        Public m_IsStrangPlug As Boolean
#Region "Serialization"
        Public Sub New()

        End Sub

        Public Sub New(ByVal h As Handle)
            MyBase.New(h)
        End Sub
#End Region
#Region "Properties"
        Public Overrides ReadOnly Property TableName() As String
            Get
                Return "Plug"
            End Get
        End Property

        Public Overrides ReadOnly Property NameOfType() As String
            Get
                Return "Végelzáró"
            End Get
        End Property

        <WrapperProperty(Visible:=False)>
        Public ReadOnly Property IsStrangPlug() As Boolean
            Get
                Return m_IsStrangPlug
            End Get
        End Property

#End Region 'End: Properties

        ''' <summary>
        ''' Left empty, so the block has no body line, only the circle and marker of its single end.
        ''' </summary>
        Protected Overrides Sub CreateBTRInside(btr As BlockTableRecord, doc As Autodesk.AutoCAD.ApplicationServices.Document)
        End Sub

        Public Overrides Sub SetValue(name As String, value As Object)
            MyBase.SetValue(name, value)
            If String.Equals(name, "IsStrangPlug") Then
                m_IsStrangPlug = CBool(value)
            End If
        End Sub

        Protected Overrides Sub Init(ds As Database.Table.Index.IndexDataSet)
            MyBase.Init(ds)
            ' Read after the base Init fills the shared values. CType turns a Nothing value into
            ' False.
            m_IsStrangPlug = CType(ds.Fields.FieldByName("isstrangplug").Value, Boolean)
        End Sub


    End Class

End Namespace
