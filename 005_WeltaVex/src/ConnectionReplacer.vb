' Pairs a pipe-system connection with the PipeSystemReplacer it belongs to, and carries
' ConnectedIndex, Weight and outer values that callers can change. Disposing only drops both
' references.
Option Compare Text

Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports WeltaVex.Objects

Public Class ConnectionReplacer : Inherits Replacer
    Private m_Connection As PipeSystemConnection
    Private m_Connected As PipeSystemReplacer
    ''' <summary>
    ''' ConnectedIndex is copied from the connection once, in the constructor, so assigning
    ''' Connection later leaves it unchanged. Weight starts at 0 and outer starts at False.
    ''' </summary>
    Public ConnectedIndex As Int32, Weight As Int32 = 0, outer As Boolean = False

    Public Sub New(ByVal c As PipeSystemConnection, ByVal conn As PipeSystemReplacer)
        MyBase.New()
        m_Connection = c
        m_Connected = conn
        ConnectedIndex = c.ConnectedIndex
    End Sub

    Public Property Connection() As PipeSystemConnection
        Get
            Return m_Connection
        End Get
        Set(ByVal value As PipeSystemConnection)
            m_Connection = value
        End Set
    End Property

    Public Property Connected() As PipeSystemReplacer
        Get
            Return m_Connected
        End Get
        Set(ByVal value As PipeSystemReplacer)
            m_Connected = value
        End Set
    End Property

    Protected Overrides Sub DisposeManaged()
        MyBase.DisposeManaged()
        m_Connection = Nothing
        m_Connected = Nothing
    End Sub

End Class
