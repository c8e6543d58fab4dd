Imports System

Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry

Namespace Objects
	Public Class CoolerItem
		Inherits Item

		''' <summary>
		''' Read only through Handle; nothing in this class assigns it.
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
				' A NaN power reads as 0.0, so summing or printing the powers of several items
				' never picks up NaN from this getter.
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

	End Class
End Namespace
