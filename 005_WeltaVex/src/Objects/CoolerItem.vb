' An item in an owner wrapper's list that records a handle and heated and cooled power, all set
' through SetValue; the power getters report NaN as 0.
Imports System

Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry

Namespace Objects
	Public Class CoolerItem
		Inherits Item

		''' <summary>
		''' Set through SetValue (by Room.SetCooler and when the room's stored list is read back).
		''' </summary>
		Private m_Handle As Handle
		Private m_HeatedPower As Double
		Private m_CooledPower As Double

		Public Sub New(ByVal aOwner As Wrapper, ByVal aIndex As Integer)
			MyBase.New(aOwner, aIndex)
		End Sub

		<WrapperProperty()> _
		Public ReadOnly Property Handle() As Handle
			Get
				Return m_Handle
			End Get
		End Property

		<WrapperProperty()> _
		Public ReadOnly Property HeatedPower() As Double
			Get
				If Double.IsNaN(m_HeatedPower) Then Return 0.0

				Return m_HeatedPower
			End Get
		End Property

		<WrapperProperty()> _
		Public ReadOnly Property CooledPower() As Double
			Get
				If Double.IsNaN(m_CooledPower) Then Return 0.0

				Return m_CooledPower
			End Get
		End Property

		''' <summary>
		''' MyBase.SetValue is not called, so only these three names have any effect here. The
		''' handle arrives as a number and is rebuilt with CLng, and a value that cannot convert
		''' throws.
		''' </summary>
		Public Overrides Sub SetValue(ByVal name As String, ByVal value As Object)
			If name = "Handle" Then m_Handle = New Handle(CLng(value))
			If name = "HeatedPower" Then m_HeatedPower = CDbl(value)
			If name = "CooledPower" Then m_CooledPower = CDbl(value)
		End Sub

	End Class
End Namespace
