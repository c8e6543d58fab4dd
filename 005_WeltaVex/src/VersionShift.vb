' Shows a Windows Forms dialog modally through AutoCAD's application service with no owner window
' and returns its result.
Option Compare Text

Public Class VersionShift

    Public Shared Function ShowModal(ByVal form As System.Windows.Forms.Form, ByVal persist As Boolean) As System.Windows.Forms.DialogResult
        Return Autodesk.AutoCAD.ApplicationServices.Application.ShowModalDialog(IntPtr.Zero, form, persist)
    End Function
End Class
