' Merges three-level XML data into a document, where each value is addressed by a root, a child
' and a leaf element name. A leaf that already exists has the new value added to it as an integer,
' and a missing leaf is created. MergeXML streams a second file, tracks the path of open elements,
' and sends each text found three levels deep through the public AddToXML overload. That overload
' wraps the single value in the nested dictionary the private overload walks.
Option Strict On
Option Explicit On
Imports System.Xml
Public Class DataCollector
	Private Shared Sub AddToXML(path As String, p As Dictionary(Of String, Dictionary(Of String, Dictionary(Of String, String))))
		Dim doc As New XmlDocument()
		' Leaves external resources referenced by the file unresolved while it loads.
		doc.XmlResolver = Nothing
		'Try to load XML or create new
		Try
			doc.Load(path)
		Catch ex As Exception
			' A missing or unreadable file starts from an empty Provision root.
			doc.LoadXml("<Provision></Provision>")
		End Try

		Dim newItemRoot As XmlNode
		For Each s1 As String In p.Keys
			For Each s2 As String In p(s1).Keys
				For Each s3 As String In p(s1)(s2).Keys
					' Spaces in names become underscores to form element names, e.g. "Pipe Length"
					' becomes Pipe_Length.
					newItemRoot = doc.SelectSingleNode("/" + s1.Replace(" ", "_") + "/" + s2.Replace(" ", "_") + "/" + s3.Replace(" ", "_"))
					If newItemRoot IsNot Nothing Then
						Try
							' Sums as integers: an existing 5 plus an added "3" gives 8; if either
							' text is not an integer, the node keeps its old text.
							newItemRoot.InnerText = (CInt(newItemRoot.InnerText) + CInt(p(s1)(s2)(s3))).ToString()
						Catch ex As Exception
						End Try
					Else
						newItemRoot = doc.SelectSingleNode("/" + s1.Replace(" ", "_") + "/" + s2.Replace(" ", "_"))
						If newItemRoot Is Nothing Then
							' A missing child is created directly under the document element,
							' whatever that element's name is.
							newItemRoot = doc.CreateElement(s2.Replace(" ", "_"))
							doc.DocumentElement.AppendChild(newItemRoot)
						End If
						If newItemRoot IsNot Nothing Then
							Dim s3Dect As XmlNode = doc.CreateElement(s3.Replace(" ", "_"))
							s3Dect.AppendChild(doc.CreateTextNode(p(s1)(s2)(s3)))
							newItemRoot.AppendChild(s3Dect)
						End If
					End If
				Next
			Next
		Next
	End Sub
	Public Shared Sub AddToXML(path As String, s1 As String, s2 As String, s3 As String, value As String)
		Dim d As New Dictionary(Of String, Dictionary(Of String, Dictionary(Of String, String)))
		d.Add(s1, New Dictionary(Of String, Dictionary(Of String, String)))
		d(s1).Add(s2, New Dictionary(Of String, String))
		d(s1)(s2).Add(s3, value)
		AddToXML(path, d)
	End Sub
	Public Shared Sub MergeXML(MainXMLFilePath As String, AddedXMLFilepath As String)
		Try
			Using reader As New XmlTextReader(AddedXMLFilepath)
			reader.XmlResolver = Nothing
			Dim actual As New List(Of String)
			Dim i As Integer = 0
			While reader.Read()
				' Empty elements are not pushed, because they produce no EndElement that would pop
				' them.
				If (reader.NodeType = XmlNodeType.Element) AndAlso Not reader.IsEmptyElement Then
					i += 1
					actual.Add(reader.Name)
				ElseIf (reader.NodeType = XmlNodeType.EndElement) Then
					actual.RemoveAt(i - 1)
					i -= 1
				ElseIf (reader.NodeType = XmlNodeType.Text) AndAlso (i = 3) Then
					AddToXML(MainXMLFilePath, actual(0), actual(1), actual(2), reader.Value)
				End If
			End While
			End Using
		Catch ex As Exception
		End Try

	End Sub
End Class
