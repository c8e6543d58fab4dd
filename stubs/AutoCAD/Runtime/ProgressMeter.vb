' Stand-in for the CAD host's status-bar progress meter (Autodesk.AutoCAD.Runtime.ProgressMeter): on
' the console it writes its title, each further tenth of the way, and the end.
Namespace Runtime

    Public Class ProgressMeter
        Inherits DisposableWrapper

        Private m_Limit As Integer
        Private m_Position As Integer
        Private m_Shown As Integer

        Public Sub Start()
            Start("")
        End Sub

        Public Sub Start(ByVal displayString As String)
            m_Limit = 0
            m_Position = 0
            m_Shown = 0
            Console.WriteLine(displayString & " ...")
        End Sub

        Public Sub SetLimit(ByVal max As Integer)
            m_Limit = max
        End Sub

        Public Sub MeterProgress()
            m_Position += 1
            If m_Limit <= 0 Then Return
            Dim tenths As Integer = Math.Min(10, m_Position * 10 \ m_Limit)
            If tenths > m_Shown Then
                m_Shown = tenths
                Console.WriteLine("  " & (tenths * 10).ToString() & "%")
            End If
        End Sub

        Public Sub [Stop]()
            Console.WriteLine("  done (" & m_Position.ToString() & ")")
        End Sub

    End Class

End Namespace
