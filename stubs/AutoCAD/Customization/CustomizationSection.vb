' Stand-in for the host's menu customization file (Customization.CustomizationSection): in the
' stand-in's plain format a main menu file lists its partial menu files, one path a line.

Namespace Customization

    Public Class PartialCuiFileCollection
        Inherits Global.System.Collections.Specialized.StringCollection
    End Class

    Public Class CustomizationSection
        Public ReadOnly Property PartialCuiFiles As New PartialCuiFileCollection

        Public Sub New(fileName As String)
            If IO.File.Exists(fileName) Then
                For Each line As String In IO.File.ReadAllLines(fileName)
                    If line.Trim() <> "" Then PartialCuiFiles.Add(line.Trim())
                Next
            End If
        End Sub
    End Class

End Namespace
