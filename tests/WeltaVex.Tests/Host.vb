Imports System.Windows.Forms
Imports Autodesk.AutoCAD.Host

' The tests share one host session, as a user's: commands run one after another.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' The program as the README starts it: the host stand-in with the plug-in loaded, driven by
''' typed lines. Run returns what the command line printed; a dialog that opens is answered by the
''' given action (for example a click on its OK button).
''' </summary>
Public Module Host

    Private m_Started As Boolean

    Public Function Run(ByVal dialog As Action(Of Form), ByVal ParamArray lines As String()) As String
        Dim out As New IO.StringWriter()
        Dim console As IO.TextWriter = System.Console.Out
        System.Console.SetOut(out)
        Dim answer As EventHandler = Sub(sender, e)
                                         For Each f As Form In Application.OpenForms.Cast(Of Form)().ToList()
                                             If f.Modal AndAlso f.Tag IsNot "answered" Then
                                                 f.Tag = "answered"
                                                 dialog(f)
                                             End If
                                         Next
                                     End Sub
        ' A timer, not Application.Idle: Mono raises no Idle in a dialog opened from a palette's event (inside DoEvents).
        Dim timer As New Timer With {.Interval = 50}
        AddHandler timer.Tick, answer
        If dialog IsNot Nothing Then timer.Start()
        Try
            If Not m_Started Then
                m_Started = True
                Program.Start(GetType(WeltaVex.WeltaVexApplication).Assembly.Location)
            End If
            Program.Run(lines)
        Finally
            timer.Dispose()
            System.Console.SetOut(console)
        End Try
        Return out.ToString()
    End Function

    Public Function Run(ByVal ParamArray lines As String()) As String
        Return Run(Nothing, lines)
    End Function
End Module
