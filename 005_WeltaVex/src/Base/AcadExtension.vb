Option Compare Text

Namespace Base

	''' <summary>
	''' Reaches the active drawing as a Base.Document, and shows forms the host's way.
	''' </summary>
	Public Module AcadExtension

		Public Function GetCurrentDocument() As Document
			Return New Document(Autodesk.AutoCAD.ApplicationServices.Application.DocumentManager.MdiActiveDocument)
		End Function

		<System.Runtime.CompilerServices.Extension()>
		Public Function ShowModal(ByVal form As System.Windows.Forms.Form, ByVal persist As Boolean) As System.Windows.Forms.DialogResult
			Return VersionShift.ShowModal(form, persist)
		End Function
	End Module

End Namespace
