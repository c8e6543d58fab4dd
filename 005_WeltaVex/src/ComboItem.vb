''' <summary>
''' Pairs an Id with a display Name and an optional Tag for list controls; ToString returns Name, so
''' controls display that text.
''' </summary>
Public Class ComboItem
	Protected m_Id As Object
	Private m_Name As String
	Private m_Tag As Object
	Public Sub New(ByVal Id As Object, ByVal name As String)
		m_Id = Id
		m_Name = name
	End Sub
	Public Property Name() As String
		Get
			Return m_Name
		End Get
		Set(ByVal v As String)
			m_Name = v
		End Set
	End Property
	ReadOnly Property Id() As Object
		Get
			Return m_Id
		End Get
	End Property
	Public Property Tag() As Object
		Get
			Return m_Tag
		End Get
		Set(ByVal v As Object)
			m_Tag = v
		End Set
	End Property

	Public Overrides Function ToString() As String
		Return m_Name
	End Function

	''' <summary>
	''' Another object of exactly ComboItem is equal when the Ids match by the boxed Id's Equals;
	''' anything else, subclasses included, falls back to reference equality.
	''' </summary>
	Public Overrides Function Equals(ByVal obj As Object) As Boolean
		If obj IsNot Nothing AndAlso obj.GetType Is GetType(ComboItem) Then
			Dim I As ComboItem = TryCast(obj, ComboItem)
			If I Is Nothing OrElse Not Me.Id.Equals(I.Id) Then
				Return False
			End If
			Return True
		End If
		Return MyBase.Equals(obj)
	End Function
End Class
