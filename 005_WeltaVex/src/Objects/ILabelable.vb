' Declares read-only property contracts for labelable objects, plus two extensions that each add
' further values on top of the base set. Both extensions inherit ILabelable, so code holding
' either type can still read every base property.
Imports Autodesk.AutoCAD.DatabaseServices

Namespace Objects
    Public Interface ILabelable
        ReadOnly Property Diameter() As String
        ReadOnly Property Length() As Double
        ReadOnly Property System() As Integer
        ReadOnly Property Arc() As Boolean
        ReadOnly Property v_flow() As Double
        ReadOnly Property Get_Handle_I() As Handle
        ReadOnly Property Get_Conns_I() As List(Of PipeSystemConnection)
        ReadOnly Property ConnectionCount_I() As Integer
        ReadOnly Property Family() As Integer
    End Interface

    Public Interface ILabelableExt
        Inherits ILabelable
        ReadOnly Property p_s() As Double
        ReadOnly Property p_sum() As Double
        ReadOnly Property p_losstill() As Double
    End Interface

    Public Interface ILabelableExtSoil
        Inherits ILabelable
        ''' <summary>
        ''' Unlike every other property in these interfaces, gradient is writable, so implementers
        ''' must accept assignment.
        ''' </summary>
        Property gradient() As Double
        ReadOnly Property hperd() As Double
    End Interface

    ''' <summary>
    ''' Friend scope limits this interface to the declaring assembly.
    ''' </summary>
    Friend Interface IListBackDoorUpdateable
        Sub Clear(ByVal name As String)
        Sub AddItem(ByVal name As String, ByVal item As Object)
    End Interface

    Public Interface IWrapperObjectExt
        Property StoreIndex() As Integer
    End Interface
End Namespace
