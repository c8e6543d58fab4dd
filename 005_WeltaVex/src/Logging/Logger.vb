' Defines the severity levels behind the stored log setting and one lazily created Logger shared
' through bo; Close acts only if that instance exists.
Option Compare Text

Imports System.ComponentModel
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Colors

Namespace Logging

    Public NotInheritable Class Logger

        Public Enum LogSeverity
            None = 0
            [Error] = 1
            Warning = 2
            Message = 3
            Always = 4
        End Enum


        Private Shared instance As Logger = Nothing

        ''' <summary>
        ''' Builds the instance on first read; Close never clears it, so reads after Close return
        ''' the same object.
        ''' </summary>
        Public Shared ReadOnly Property bo As Logger
            Get
                If instance Is Nothing Then
                    instance = New Logger()
                End If
                Return instance
            End Get
        End Property

        Public Shared Sub Close()
            If instance IsNot Nothing Then
                instance.CloseInstance()
            End If
        End Sub

        Private Sub CloseInstance()
        End Sub

        ''' <summary>
        ''' Private, so bo is the only way to get an instance.
        ''' </summary>
        Private Sub New()
        End Sub

    End Class
End Namespace
