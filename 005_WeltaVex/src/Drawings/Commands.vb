' Registers two AutoCAD commands that build an IsometricPlan on the active document's editor and
' call Generate. They differ only in the Boolean passed to the constructor. Any exception is shown
' through ErrorHandler in an OK-only message box.
Option Compare Text
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.DatabaseServices
Imports WeltaVex.Settings
Namespace Drawings
Public Class Commands

    <CommandMethod("HCAD_ISOMETRIC", CommandFlags.Session)>
    Public Sub [Isometric]()
        Try
            ' With no drawing open, MdiActiveDocument is Nothing, and reading Editor throws into
            ' the Catch below.
            Dim _Isometric As New IsometricPlan(Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Editor, False)
            _Isometric.Generate()
        Catch ex As Exception
            ErrorHandler.Instance.ErrorMessage(ex, MsgBoxStyle.OkOnly)
        End Try
    End Sub
    <CommandMethod("HCAD_ISOMETRICGROUND", CommandFlags.Session)>
    Public Sub [IsometricGround]()
        Try
            ' Passing True is the only difference from HCAD_ISOMETRIC.
            Dim _Isometric As New IsometricPlan(Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Editor, True)
            _Isometric.Generate()
        Catch ex As Exception
            ErrorHandler.Instance.ErrorMessage(ex, MsgBoxStyle.OkOnly)
        End Try
    End Sub
End Class
End Namespace
