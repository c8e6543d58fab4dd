' Provides the HCAD_LOGSEVERITY command. It shows the stored log severity by its localized name,
' offers the five severity names as keywords, and writes the chosen level back to the user
' settings. The same resource strings are used as the keywords and as the values the reply is
' checked against. Option Compare Text makes those checks case-insensitive.
Option Compare Text

Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Colors

Namespace Logging
    Public Class LogCommands

        <CommandMethod("HCAD_LOGSEVERITY")>
        Public Sub SetSeverity()
            Dim ed As Editor = Application.DocumentManager.MdiActiveDocument.Editor
            Dim pkw As PromptKeywordOptions
            Dim pr As PromptResult
            Dim currentSeverity As String = ""

            ' Maps the stored enum value to its localized name for the prompt; a stored value
            ' outside these five cases leaves currentSeverity empty, so the prompt shows a blank
            ' current level.
            Select Case My.Settings.LogSeverity
                Case Logger.LogSeverity.None
                    currentSeverity = My.Resources.LogResource.LogSeverityNone
                Case Logger.LogSeverity.Error
                    currentSeverity = My.Resources.LogResource.LogSeverityError
                Case Logger.LogSeverity.Warning
                    currentSeverity = My.Resources.LogResource.LogSeverityWarning
                Case Logger.LogSeverity.Message
                    currentSeverity = My.Resources.LogResource.LogSeverityMessage
                Case Logger.LogSeverity.Always
                    currentSeverity = My.Resources.LogResource.LogSeverityAlways
            End Select

            ' The leading vbCrLf starts the prompt on a new command-line row, and currentSeverity
            ' fills the format string's placeholder.
            pkw = New PromptKeywordOptions(vbCrLf + String.Format(My.Resources.LogResource.SelectLogSeverity, currentSeverity))
            pkw.Keywords.Add(My.Resources.LogResource.LogSeverityNone)
            pkw.Keywords.Add(My.Resources.LogResource.LogSeverityError)
            pkw.Keywords.Add(My.Resources.LogResource.LogSeverityWarning)
            pkw.Keywords.Add(My.Resources.LogResource.LogSeverityMessage)
            pkw.Keywords.Add(My.Resources.LogResource.LogSeverityAlways)
            pr = ed.GetKeywords(pkw)
            ' A cancelled or failed prompt skips this whole block, so the setting is neither
            ' changed nor saved.
            If (pr.Status = PromptStatus.OK) Then
                If (pr.StringResult = My.Resources.LogResource.LogSeverityAlways) Then
                    My.Settings.LogSeverity = Logger.LogSeverity.Always
                ElseIf (pr.StringResult = My.Resources.LogResource.LogSeverityError) Then
                    My.Settings.LogSeverity = Logger.LogSeverity.Error
                ElseIf (pr.StringResult = My.Resources.LogResource.LogSeverityWarning) Then
                    My.Settings.LogSeverity = Logger.LogSeverity.Warning
                ElseIf (pr.StringResult = My.Resources.LogResource.LogSeverityMessage) Then
                    My.Settings.LogSeverity = Logger.LogSeverity.Message
                ElseIf (pr.StringResult = My.Resources.LogResource.LogSeverityNone) Then
                    My.Settings.LogSeverity = Logger.LogSeverity.None
                End If
                ' Writes the new level to the user settings store; without this the choice stays
                ' only in memory.
                My.Settings.Save()
            End If
        End Sub

    End Class
End Namespace
