' Creates roof drain objects at a picked point and ties them to the control's Roof. CreateObject
' builds an instance of Type, initializes it with TypeId, and stores the roof's handle on it. It
' then draws the custom object, using an ".Overflow" type id when the checkbox is ticked.
' BeforeCommit registers the drain with the roof, saves the entered name, and places a red text
' label at the drain position. Roof must be assigned before either path runs.
Option Compare Text

#Region "Imports"

Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry

#End Region

Public Class RoofDrainUserControl
    Inherits EquipmentUserControl

#Region "Properties"
    Private m_Roof As Objects.Roof = Nothing
    Public Property Roof() As Objects.Roof
        Get
            Return m_Roof
        End Get
        Set(ByVal value As Objects.Roof)
            m_Roof = value
        End Set
    End Property
#End Region

#Region "Methods"

    Protected Overrides Sub InitializeObject(obj As Objects.NonPipe)
        MyBase.InitializeObject(obj)
        ' Reads Roof.Handle, so a Nothing Roof fails object creation here.
        obj.SetValue("Roof", Roof.Handle.Value)
    End Sub

    Public Overrides Function CreateObject(ByVal doc As Autodesk.AutoCAD.ApplicationServices.Document, ByVal p As Point3d) As Objects.NonPipe
        Dim newObj As Objects.NonPipe = TryCast(System.Activator.CreateInstance(Type, New Object() {}), Objects.NonPipe)
        newObj.Initialize(TypeId)
        InitializeObject(newObj)

        ' A copy is used so Initialize above keeps the plain TypeId and only the drawn object gets
        ' the overflow variant.
        Dim usedTypeId As String = TypeId
        If (EmergencyOverFlowCheckBox.Checked) Then
            usedTypeId &= ".Overflow"
            newObj.SetValue("EmergencyOverFlow", True)
        End If
        newObj.CreateCustomObject(p, Drawing.DrawingManager.Instance.Document, usedTypeId, "0")

        ObjectCreated(newObj)

        newObj.Modified(doc)

        Return newObj

    End Function

    Public Overloads Overrides Sub BeforeCommit(ByVal obj As Objects.NonPipe)
        MyBase.BeforeCommit(obj)

        ' The cast assumes the committed object is a RoofDrain.
        Roof.SetRoofDrain(CType(obj, Objects.RoofDrain))
        Roof.Modified(Drawing.DrawingManager.Instance.Document)
        obj.SetValue("RoofDrainName", RoofDrainNameTextBox.Text)

        With CType(obj, Objects.RoofDrain)

            Dim drainLabelText As String

            drainLabelText = String.Empty
            drainLabelText &= .RoofDrainName

            ' Creates the layer before adding the label text to it.
            Objects.WrapperCache.Instance.CreateLayer(Drawing.DrawingManager.Instance.Document, "_PL_LABEL_RDMAIN", System.Drawing.Color.Red)
            AcadHelper.AddText(.Position, drainLabelText, 125, PipeSys.RainDrain, Drawing.DrawingManager.Instance.Document, "_PL_LABEL_RDMAIN")

        End With

    End Sub
#End Region

End Class
