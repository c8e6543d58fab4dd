#If ARDUCAD Then
Imports Com.ArduCAD.Services
#Else
Imports Autodesk.AutoCAD.Runtime
#End If

Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports WeltaVex.Database.Table.Index

Namespace Objects
    ''' <summary>
    ''' Behaves as FloorHeatingManifold. Every override here only delegates to the base.
    ''' </summary>
    Public Class IndustrialFloorHeatingManifold
        Inherits FloorHeatingManifold

        ''' <summary>
        ''' Passes straight to the base constructor, so the base setup runs unchanged.
        ''' </summary>
        Public Sub New()
            MyBase.New()
        End Sub
        ''' <summary>
        ''' The Handle goes to the base constructor as given.
        ''' </summary>
        Public Sub New(ByVal h As Handle)
            MyBase.New(h)
        End Sub
        ''' <summary>
        ''' The only member that differs from the base class.
        ''' </summary>
        Public Overrides ReadOnly Property TableName As String
            Get
                ' A fixed literal, so every instance reports the same name whatever its state.
                Return "IndustrialFloorHeatingManifold"
            End Get
        End Property

        ''' <summary>
        ''' The same dataset goes to MyBase.Init; any code added after this call runs once the base
        ''' setup is done.
        ''' </summary>
        Protected Overrides Sub Init(ByVal ds As IndexDataSet)
            MyBase.Init(ds)
        End Sub
        ''' <summary>
        ''' The name and value pass through untouched, so the base alone decides how an unknown name
        ''' or a Nothing value is handled.
        ''' </summary>
        Public Overrides Sub SetValue(ByVal name As String, ByVal value As Object)
            MyBase.SetValue(name, value)
        End Sub
        Protected Overrides Sub AddItem(ByVal name As String, ByVal item As Object)
            MyBase.AddItem(name, item)
        End Sub
        Protected Overrides Sub Clear(ByVal name As String)
            MyBase.Clear(name)
        End Sub
    End Class
End Namespace
