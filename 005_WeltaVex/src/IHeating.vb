' Exposes a drawing object's handle together with its heating power.
Namespace Objects
Public Interface IHeating
    ReadOnly Property Handle() As Autodesk.AutoCAD.DatabaseServices.Handle
    ReadOnly Property HeatingPower() As Double
End Interface
End Namespace
