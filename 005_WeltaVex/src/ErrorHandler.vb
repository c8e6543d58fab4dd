' Single lazily created instance that shows an exception's type name and message in a message box;
' the private constructor forces all use through Instance.
Imports System.Windows.Forms
Public NotInheritable Class ErrorHandler

	Private Shared theInstance As ErrorHandler = Nothing

	Public Sub ErrorMessage(ByVal ex As Exception, Optional ByVal boxstyle As MsgBoxStyle = MsgBoxStyle.OkOnly)

		MsgBox(ex.GetType().Name & ": " & ex.Message, boxstyle)
	End Sub

	Public Shared ReadOnly Property Instance() As ErrorHandler
		Get
			If theInstance Is Nothing Then
				theInstance = New ErrorHandler
			End If
			Return theInstance
		End Get
	End Property

	Private Sub New()
	End Sub

End Class
