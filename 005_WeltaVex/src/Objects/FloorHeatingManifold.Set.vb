' Lets FloorHeatingManifold load and store its values and keep a list of valve positions. SetValue
' copies named values into fields after the base class stores them. AddItem and Clear keep
' m_Valves in step with the "ValvePosition" collection. SetValve maps a connection index to a
' valve slot and fills that valve's data.
Imports WeltaVex.Drawing
Imports WeltaVex.Database
Imports System.Runtime.InteropServices
Imports WeltaVex.Objects.Calculations

Namespace Objects
Partial Public Class FloorHeatingManifold
    Inherits EQFitting

    Protected Overrides Sub Init(ByVal ds As WeltaVex.Database.Table.Index.IndexDataSet)
        MyBase.Init(ds)
    End Sub

    Public Overrides Sub SetValue(ByVal name As String, ByVal value As Object)
        MyBase.SetValue(name, value)

        If name.Equals("FHMixing") Then
            Me.m_FHMixing = CInt(value)
        End If
        If name.Equals("FHMBox") Then
            Me.m_FHMBox = CInt(value)
        End If
        If name.Equals("SumPower") Then
            Me.m_SumPower = CDbl(value)
        End If
        If name.Equals("Pressure") Then
            Me.m_Pressure = CDbl(value)
        End If
        If name.Equals("PressureDrop1") Then
            Me.m_PressureDrop1 = CDbl(value)
        End If
        If name.Equals("PressureDrop2") Then
            Me.m_PressureDrop2 = CDbl(value)
        End If
        If name.Equals("Flow") Then
            Me.m_Flow = CDbl(value)
        End If
        If name.Equals("CoolingJust") Then
            Me.m_CoolingJust = CBool(value)
        End If
    End Sub

    Protected Overrides Sub AddItem(ByVal name As String, ByVal item As Object)
        MyBase.AddItem(name, item)

        If name.Equals("ValvePosition") Then
            Me.m_Valves.Add(TryCast(item, ValvePosition))
        End If
    End Sub

    Protected Overrides Sub Clear(ByVal name As String)
        MyBase.Clear(name)

        If name.Equals("ValvePosition") Then
            Me.m_Valves.Clear()
        End If
    End Sub

    ''' <summary>
    ''' Each valve covers two connections after the first two. vIndex = (cr−2)\2 maps cr 2 and 3 to
    ''' 0 and cr 6 to 2. vCount = (connections−2)\2, so 10 connections give 4 valves. A vIndex at or
    ''' above vCount returns without changes.
    ''' </summary>
    Public Sub SetValve(ByVal cr As Integer, ByVal v As Double, ByVal resistance As Double, ByVal length As Double,
                        ByVal diameter As String, ByVal PLength As String, ByVal roomnumber As String, ByVal roomname As String,
                        ByVal floor As String, ByVal flow As Double, ByVal power As Double, ByVal distance As String,
                        ByVal temperatures As String, ByVal circlepower As Double, ByVal smaller As Integer,
                        Optional ByVal onlyresistance As Boolean = False)
        Dim vIndex As Integer = (cr - 2) \ 2
        Dim vCount As Integer = (Me.m_Connections.Count - 2) \ 2

        If vIndex >= vCount Then Exit Sub

        If Not onlyresistance Then
            ' A valve count that differs from vCount rebuilds the list with fresh valves, which
            ' drops earlier valve data. With onlyresistance set, this step and the position fields
            ' are skipped, so the list must already hold vIndex.
            If Me.m_Valves.Count <> vCount Then
                Me.m_Valves.Clear()
                For i As Integer = 1 To vCount
                    Me.m_Valves.Add(New ValvePosition(Me, 0))
                Next
            End If

            Me.m_Valves(vIndex).SetValue("ConnectionIndex", cr)
            Me.m_Valves(vIndex).SetValue("ValvePos", v)
        End If

        Me.m_Valves(vIndex).SetValue("Resistance", resistance)
        Me.m_Valves(vIndex).SetValue("Length", length)
        Me.m_Valves(vIndex).SetValue("Diameter", diameter)
        Me.m_Valves(vIndex).SetValue("PLength", PLength)
        Me.m_Valves(vIndex).SetValue("RoomName", roomname)
        Me.m_Valves(vIndex).SetValue("RoomNumber", roomnumber)
        Me.m_Valves(vIndex).SetValue("Floor", floor)
        Me.m_Valves(vIndex).SetValue("Flow", flow)
        Me.m_Valves(vIndex).SetValue("Power", power)
        Me.m_Valves(vIndex).SetValue("Distance", distance)
        Me.m_Valves(vIndex).SetValue("Temperatures", temperatures)
        Me.m_Valves(vIndex).SetValue("CirclePower", circlepower)
        Me.m_Valves(vIndex).SetValue("Smaller", smaller)
    End Sub

    ''' <summary>
    ''' Resets only resistance, length, diameter and floor. Room, flow and power values are kept,
    ''' and vIndex must already exist in m_Valves.
    ''' </summary>
    Public Sub InitValve(ByVal vIndex As Integer)
        Me.m_Valves(vIndex).SetValue("Resistance", 0)
        Me.m_Valves(vIndex).SetValue("Length", 0)
        Me.m_Valves(vIndex).SetValue("Diameter", "0")
        Me.m_Valves(vIndex).SetValue("Floor", "0")
    End Sub
End Class
End Namespace
