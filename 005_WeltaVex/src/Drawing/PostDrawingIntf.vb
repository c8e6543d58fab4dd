' Contract for a step that runs against a Wrapper and returns a dialog result.
Imports WeltaVex.Objects

Namespace Drawing
Public Interface PostDrawingIntf
    Function Run(ByVal w As Wrapper) As DialogResult
End Interface
End Namespace
