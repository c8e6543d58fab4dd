' Holds the form's wall and opening data, counters and flags, and builds its designer controls
' when constructed; Option Compare Text makes string comparisons in this file ignore case.
Option Compare Text

#Region "Imports"

Imports System.ComponentModel

#End Region 'Imports

Partial Public Class RoomForm
#Region "Fields"

    Private m_WallStrs As New List(Of WallStr)
    ''' <summary>
    ''' Nested lists, so each inner list holds a separate group of OpeningStr items.
    ''' </summary>
    Private m_OpeningStrs As New List(Of List(Of OpeningStr))
    Private m_Edit As Boolean = False
    Private m_FloorU As Double = 0.0
    Private m_RoofU As Double = 0.0
    Private m_FromWW As Boolean = False

    Private m_WallCounter As Integer = 0
    Private m_OpeningCounter As Integer = 0
    Private m_Walls As New Dictionary(Of Integer, WallStruct)
    Private m_Updating As Boolean = False

#End Region 'Fields

#Region "Subs"

    Public Sub New()

        ' Dieser Aufruf ist für den Designer erforderlich.
        InitializeComponent()

    End Sub

#End Region 'Subs


End Class
