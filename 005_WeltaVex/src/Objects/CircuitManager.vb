' Keeps an ordered, index-addressed list of Circuit objects behind the ICircuit interface. Callers
' add, replace and remove circuits by position and read the whole list back as arrays of
' description strings, one entry per circuit in list order. Option Compare Text makes the string
' tests in AddItem and Clear case-insensitive. DrySlabField only passes a handle through to its
' DryField base.
Option Compare Text
Imports System.Xml.Serialization
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Runtime
Imports WeltaVex.Drawing
Imports WeltaVex.Log
Imports WeltaVex.Database.Table
Imports WeltaVex.Database.Table.Index
Imports WeltaVex.LayoutCode
Imports WeltaVex.Functions
Namespace Objects
    Public Class CircuitManager
        Implements ICircuit
        ''' <summary>
        ''' Holds the circuits in insertion order. The index used by Circuits, RemoveCircuit and
        ''' ModifyCircuit is a position in this list.
        ''' </summary>
        Property m_lstCircuits As New List(Of Circuit) Implements ICircuit.m_lstCircuits 'Circuitdata for post
        Dim m_Wrapper As Wrapper = Nothing
        Public Sub New(ByVal p_Wrapper As Wrapper)
            m_Wrapper = p_Wrapper
        End Sub
        ReadOnly Property CircuitCount() As Integer Implements ICircuit.CircuitCount
            Get
                Return m_lstCircuits.Count()
            End Get
        End Property
        ReadOnly Property CircuitsDetails() As String() Implements ICircuit.CircuitsDetails
            Get
                ' Each description array is built fresh from the list on every read, so it has
                ' exactly CircuitCount entries in list order.
                Return m_lstCircuits.Select(Function(x) x.GetDescription()).ToArray()
            End Get
        End Property
        ReadOnly Property CircuitsDetails2() As String() Implements ICircuit.CircuitsDetails2
            Get
                Return m_lstCircuits.Select(Function(x) x.GetDescription2()).ToArray()
            End Get
        End Property
        ReadOnly Property CircuitsDetailsShort() As String() Implements ICircuit.CircuitsDetailsShort
            Get
                Return m_lstCircuits.Select(Function(x) x.GetDescriptionShort()).ToArray()
            End Get
        End Property
        ReadOnly Property Circuits(ByVal idx As Integer) As Circuit
            Get
                ' Accepts only 0 through Count-1 and returns Nothing for any other index instead
                ' of throwing.
                If (-1 < idx And idx < m_lstCircuits.Count) Then
                    Return m_lstCircuits(idx)
                End If
                Return Nothing
            End Get
        End Property

        Public Sub AddCircuit(p_Circuit As Circuit) Implements ICircuit.AddCircuit

            m_lstCircuits.Add(p_Circuit)

        End Sub
        Public Sub RemoveCircuit(ByVal idx As Integer) Implements ICircuit.RemoveCircuit

            ' Unlike the Circuits getter, an out-of-range index throws here. Every circuit after
            ' idx moves down one position.
            m_lstCircuits.RemoveAt(idx)

        End Sub
        Public Sub ModifyCircuit(ByVal idx As Integer, ByVal p_Circuit As Circuit) Implements ICircuit.ModifyCircuit

            ' Replaces the entry in place, so the other positions stay the same. An out-of-range
            ' index throws.
            m_lstCircuits(idx) = p_Circuit

        End Sub
        Public Sub AddItem(name As String, item As Object)
            ' With Option Compare Text, "circuits" or "CIRCUITS" also match. Any other name is
            ' silently ignored.
            If name = "Circuits" Then
                m_lstCircuits.Add(TryCast(item, Circuit))
            End If
        End Sub
        Public Sub Clear(name As String)
            If name = "Circuits" Then
                m_lstCircuits.Clear()
            End If
        End Sub
    End Class
End Namespace
''' <summary>
''' Adds no members of its own. Construction just hands the drawing handle to DryField.
''' </summary>
Public Class DrySlabField
    Inherits DryField
    Sub New(ByVal h As Handle)
        MyBase.New(h)
    End Sub
End Class
