' Links two pipe-system replacers as a read-only Connection and Connected pair. Disposal clears
' both references without disposing either replacer.
Option Compare Text

Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports WeltaVex.Objects

Public Class OuterConnectionReplacer : Inherits Replacer
    Private m_Connection As PipeSystemReplacer
    Private m_Connected As PipeSystemReplacer

    ''' <summary>
    ''' The first argument becomes Connection and the second becomes Connected, and neither can
    ''' change afterwards.
    ''' </summary>
    Public Sub New(ByVal p_conn As PipeSystemReplacer, ByVal p_conn_opp As PipeSystemReplacer)
        MyBase.New()
        m_Connection = p_conn
        m_Connected = p_conn_opp
    End Sub

    Public ReadOnly Property Connection() As PipeSystemReplacer
        Get
            Return m_Connection
        End Get
    End Property

    Public ReadOnly Property Connected() As PipeSystemReplacer
        Get
            Return m_Connected
        End Get
    End Property

    Protected Overrides Sub DisposeManaged()
        MyBase.DisposeManaged()
        m_Connection = Nothing
        m_Connected = Nothing
    End Sub

End Class
