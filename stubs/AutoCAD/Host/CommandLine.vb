' Stand-in for the host's command line: where typed lines come from (lines given to
' Program.Run, or standard input read on a background thread while the UI thread pumps Windows
' Forms messages), and the text queued by Document.SendStringToExecute.
'
' Grammar of a line: at the Command: prompt a command name (HCAD_ROOM, _.hcad_room); at a prompt
' a point x,y[,z], a number, a keyword, a text, an entity as its hex handle, a selection as
' handles separated by spaces, an empty line for Enter, *cancel* for Esc.

Namespace Host

    Public NotInheritable Class CommandLine

        ''' <summary>Lines given to Program.Run.</summary>
        Private Shared ReadOnly Script As New Queue(Of String)
        ''' <summary>Texts queued by SendStringToExecute, run at the next Command: prompt.</summary>
        Private Shared ReadOnly Posted As New Queue(Of String)
        ''' <summary>The remaining words of the queued text now running: answers to its prompts.</summary>
        Private Shared ReadOnly PostedArgs As New Queue(Of String)
        Private Shared Stdin As Concurrent.BlockingCollection(Of String)
        Private Shared EchoStdin As Boolean

        Private Sub New()
        End Sub

        ''' <summary>Reads standard input on a background thread from now on.</summary>
        Friend Shared Sub ListenToConsole()
            Stdin = New Concurrent.BlockingCollection(Of String)()
            EchoStdin = Console.IsInputRedirected
            Dim reader As New Threading.Thread(
                Sub()
                    Do
                        Dim line As String = Console.In.ReadLine()
                        If line Is Nothing Then Exit Do
                        Stdin.Add(line)
                    Loop
                    Stdin.CompleteAdding()
                End Sub)
            reader.IsBackground = True
            reader.Start()
        End Sub

        Friend Shared Sub AddLines(lines As IEnumerable(Of String))
            For Each l As String In lines
                Script.Enqueue(l)
            Next
        End Sub

        Friend Shared Sub Post(text As String)
            Posted.Enqueue(text)
        End Sub

        ''' <summary>What the host's native acedPostCommand (Native/accore.c) hands on: queued like SendStringToExecute.</summary>
        Friend Delegate Function PostHandler(<Global.System.Runtime.InteropServices.MarshalAs(Global.System.Runtime.InteropServices.UnmanagedType.LPWStr)> text As String) As Integer
        Private Shared ReadOnly NativePost As PostHandler = Function(text As String)
                                                                Post(text)
                                                                Return 1
                                                            End Function

        <Global.System.Runtime.InteropServices.DllImport("libaccore.so")>
        Private Shared Sub acad_set_post_command(handler As PostHandler)
        End Sub

        Friend Shared Sub ListenToNative()
            acad_set_post_command(NativePost)
        End Sub

        ''' <summary>
        ''' The answer to a prompt: the next word of the running queued text, else the next given
        ''' line, else the next line of standard input. Nothing at the end of input.
        ''' </summary>
        Friend Shared Function ReadInput(prompt As String) As String
            Console.Write(prompt)
            Dim line As String = Nothing
            If PostedArgs.Count > 0 Then
                line = PostedArgs.Dequeue()
            ElseIf Script.Count > 0 Then
                line = Script.Dequeue()
            ElseIf Stdin IsNot Nothing Then
                Do Until Stdin.TryTake(line, 20)
                    If Stdin.IsCompleted Then Exit Do
                    Pump()
                Loop
                If Not EchoStdin Then Return line
            End If
            Console.WriteLine(If(line, ""))
            Pump()
            Return line
        End Function

        ''' <summary>Handles the windows' messages; an exception from a palette's or form's event handler is reported.</summary>
        Private Shared Sub Pump()
            Try
                Global.System.Windows.Forms.Application.DoEvents()
            Catch ex As System.Exception
                Console.WriteLine()
                Console.WriteLine("Error: " & ex.ToString())
            End Try
        End Sub

        ''' <summary>The next command: queued text first (its first word), else a typed line.</summary>
        Friend Shared Function ReadCommand() As String
            PostedArgs.Clear()
            If Posted.Count > 0 Then
                Dim words As List(Of String) = Split(Posted.Dequeue())
                If words.Count = 0 Then Return ""
                For Each w As String In words.Skip(1)
                    PostedArgs.Enqueue(w)
                Next
                Console.WriteLine("Command: " & words(0))
                Return words(0)
            End If
            Return ReadInput("Command: ")
        End Function

        ''' <summary>
        ''' Words of queued text: (command "name" "answer"...) gives the name and its answers; other
        ''' text is split at spaces and line ends outside quotes. Other LISP text stays whole.
        ''' </summary>
        Private Shared Function Split(text As String) As List(Of String)
            Dim t As String = text.Trim()
            Dim m As Global.System.Text.RegularExpressions.Match = Global.System.Text.RegularExpressions.Regex.Match(t, "^\(\s*command\s+(.*)\)$", Global.System.Text.RegularExpressions.RegexOptions.IgnoreCase Or Global.System.Text.RegularExpressions.RegexOptions.Singleline)
            If m.Success Then
                t = m.Groups(1).Value
            ElseIf t.StartsWith("(") Then
                Return New List(Of String) From {t}
            End If
            Dim words As New List(Of String)
            For Each w As Global.System.Text.RegularExpressions.Match In Global.System.Text.RegularExpressions.Regex.Matches(t, """([^""]*)""|(\S+)")
                words.Add(If(w.Groups(1).Success, w.Groups(1).Value, w.Groups(2).Value))
            Next
            Return words
        End Function

    End Class

End Namespace
