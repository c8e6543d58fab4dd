' Hooks the plug-in into AutoCAD's load and quit cycle. Loading sets up the document manager and,
' when a drawing is open, queues the menu and project manager commands. Quitting finalizes
' documents and closes the shared managers and the logger.
Option Strict Off
Option Explicit On
Option Infer Off
Imports Autodesk.AutoCAD.Runtime
Imports Acad = Autodesk.AutoCAD.ApplicationServices.Core.Application
Imports WeltaVex.ProjectMan
Imports WeltaVex.Logging
Imports WeltaVex.Database
Imports WeltaVex.Drawing
Imports WeltaVex.Document
Imports WeltaVex.Base

Public Class WeltaVexApplication
	Implements Autodesk.AutoCAD.Runtime.IExtensionApplication

	Public Sub Initialize() Implements IExtensionApplication.Initialize
		DocumentManager.Instance.InitializeDocumentManager()
		If Acad.DocumentManager.MdiActiveDocument IsNot Nothing Then
			' SendStringToExecute queues these commands to run after loading returns rather than
			' running them now.
			Acad.DocumentManager.MdiActiveDocument.SendStringToExecute("(command ""_.hcad_loadmenu"") ", True, False, False)
			Acad.DocumentManager.MdiActiveDocument.SendStringToExecute("(command ""_.hcad_projectman"") ", True, False, True)
		End If
		AddHandler Acad.QuitWillStart, AddressOf OnQuitWillStart
	End Sub

	Public Sub Terminate() Implements IExtensionApplication.Terminate
		RemoveHandler Acad.QuitWillStart, AddressOf OnQuitWillStart
	End Sub

	Private Sub OnQuitWillStart(sender As Object, e As EventArgs)
		' Documents are finalized first, then each shared manager is closed in this order.
		DocumentManager.Instance.FinalizeDocumentManager()
		DatabaseManager.Close()
		DocumentManager.Close()
		DrawingManager.Close()
		Logger.Close()
		ProjectManager.Close()
	End Sub

End Class
