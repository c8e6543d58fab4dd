' Stand-in for the host's core application object (ApplicationServices.Core.Application): the
' open documents, system variables, alerts, quitting and calling a LISP function.

Namespace ApplicationServices.Core

    Public Class Application

        Private Shared ReadOnly m_Documents As New DocumentCollection()
        ''' <summary>
        ''' System variables kept as values. DBMOD is read from the active document; MENUNAME is the
        ''' main menu file (without .cuix) beside acad.exe.
        ''' </summary>
        Private Shared ReadOnly m_Variables As New Dictionary(Of String, Object)(StringComparer.OrdinalIgnoreCase) From {
            {"MENUNAME", IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "main")}, {"CMDECHO", 1S}, {"FILEDIA", 1S}, {"SSMAUTOOPEN", 1S}}
        ''' <summary>Methods marked LispFunction in the loaded plug-ins, by function name.</summary>
        Friend Shared ReadOnly LispFunctions As New Dictionary(Of String, Reflection.MethodInfo)(StringComparer.OrdinalIgnoreCase)

        Public Shared Event QuitWillStart As EventHandler

        Protected Sub New()
        End Sub

        Public Shared ReadOnly Property DocumentManager As DocumentCollection
            Get
                Return m_Documents
            End Get
        End Property

        Public Shared Function GetSystemVariable(name As String) As Object
            If name.Equals("DBMOD", StringComparison.OrdinalIgnoreCase) Then
                Dim doc As Document = m_Documents.MdiActiveDocument
                Return CShort(If(doc IsNot Nothing AndAlso doc.IsModified, 1, 0))
            End If
            If Not m_Variables.ContainsKey(name) Then Throw New ArgumentException("Unknown system variable " & name)
            Return m_Variables(name)
        End Function

        Friend Shared Function IsSystemVariable(name As String) As Boolean
            Return m_Variables.ContainsKey(name)
        End Function

        Public Shared Sub SetSystemVariable(name As String, value As Object)
            If Not m_Variables.ContainsKey(name) Then Throw New ArgumentException("Unknown or read-only system variable " & name)
            m_Variables(name) = value
        End Sub

        ''' <summary>Alerts go to the console.</summary>
        Public Shared Sub ShowAlertDialog(message As String)
            Console.WriteLine()
            Console.WriteLine("** " & message & " **")
        End Sub

        Public Shared Sub UpdateScreen()
            Global.System.Windows.Forms.Application.DoEvents()
        End Sub

        ''' <summary>
        ''' Calls the LISP function named by the first value with the remaining values, and returns
        ''' what it returns (a ResultBuffer, or Nothing).
        ''' </summary>
        Public Shared Function Invoke(args As DatabaseServices.ResultBuffer) As DatabaseServices.ResultBuffer
            Dim values As List(Of DatabaseServices.TypedValue) = args.Cast(Of DatabaseServices.TypedValue)().ToList()
            If values.Count = 0 Then Throw New ArgumentException("No LISP function named")
            Dim name As String = values(0).Value.ToString()
            If Not LispFunctions.ContainsKey(name) Then Throw New ArgumentException("No LISP function " & name)
            Dim rest As New DatabaseServices.ResultBuffer()
            For Each v As DatabaseServices.TypedValue In values.Skip(1)
                rest.Add(v)
            Next
            Return TryCast(Host.Program.CallMethod(LispFunctions(name), New Object() {rest}), DatabaseServices.ResultBuffer)
        End Function

        Friend Shared Sub OnQuitWillStart()
            RaiseEvent QuitWillStart(Nothing, EventArgs.Empty)
        End Sub

    End Class

End Namespace
