' Declares a contract for objects holding a list of Circuit values, offering string summaries, a
' count, and add, remove and modify operations addressed by list index.
Namespace Objects

    Public Interface ICircuit

        <WrapperProperty("", "", "", True, "", True, 4, "", "", Category:="Physical", Name:="Circles", Description:="Circles", Store:=False)>
        ReadOnly Property CircuitsDetails As String()
        <WrapperProperty("", "", "", True, "", True, 4, "", "", Category:="Physical", Name:="Circles", Description:="Circles", Store:=False)>
        ReadOnly Property CircuitsDetails2 As String()
        ReadOnly Property CircuitsDetailsShort As String()
        Sub AddCircuit(circuit As Circuit)
        Sub RemoveCircuit(idx As Integer)
        Sub ModifyCircuit(idx As Integer, circuit As Circuit)

        ''' <summary>
        ''' As a read-write property, it lets callers replace the whole list, not only change it
        ''' through the methods above.
        ''' </summary>
        Property m_lstCircuits As List(Of Circuit)
        ReadOnly Property CircuitCount As Integer
    End Interface

End Namespace
