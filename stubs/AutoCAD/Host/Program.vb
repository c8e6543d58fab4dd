' Stand-in for the host program itself (acad.exe): opens a new or the given drawing, loads the
' plug-in assembly named on its command line as the host does, then runs typed lines as the
' command line. Host commands: LIST, SAVEAS, OPEN, QUIT, RIGHTCLICK; CUILOAD, CUIUNLOAD and system variables for the
' text the plug-in queues.
'
'   mono acad.exe <plugin.dll> [drawing]
'
' Tests drive it in-process: Program.Start(plugin, drawing), then Program.Run(lines...).

Namespace Host

    Public NotInheritable Class Program

        Private Class Command
            Public Method As Reflection.MethodInfo
            Public Flags As Runtime.CommandFlags
        End Class

        ''' <summary>The plug-ins' commands by global name, any case.</summary>
        Private Shared ReadOnly Commands As New Dictionary(Of String, Command)(StringComparer.OrdinalIgnoreCase)
        Private Shared ReadOnly Applications As New List(Of Runtime.IExtensionApplication)
        Private Shared ReadOnly Loaded As New HashSet(Of Reflection.Assembly)
        ''' <summary>One object of a command's class for each document (or none) that runs it.</summary>
        Private Shared ReadOnly Instances As New Dictionary(Of Object, Dictionary(Of Type, Object))
        Private Shared ReadOnly NoDocument As New Object
        Private Shared m_Quit As Boolean

        Private Sub New()
        End Sub

        <STAThread>
        Public Shared Function Main(args As String()) As Integer
            If args.Length < 1 Then
                Console.Error.WriteLine("usage: mono acad.exe <plugin.dll> [drawing]")
                Return 2
            End If
            Start(args(0), If(args.Length > 1, args(1), Nothing))
            CommandLine.ListenToConsole()
            Run()
            If Not m_Quit Then Quit()
            Return 0
        End Function

        ''' <summary>
        ''' Opens the drawing (a new one when none is given) as the active document, then loads the
        ''' plug-in into the running session, as loading it by hand does.
        ''' </summary>
        Public Shared Sub Start(plugin As String, Optional drawing As String = Nothing)
            CommandLine.ListenToNative()
            If drawing Is Nothing Then
                ApplicationServices.Core.Application.DocumentManager.AddNew()
            Else
                ApplicationServices.Core.Application.DocumentManager.OpenFile(drawing, False)
            End If
            LoadPlugin(plugin)
        End Sub

        ''' <summary>Runs the lines as typed on the command line; returns when they (and queued commands) are used up, or at QUIT.</summary>
        Public Shared Sub Run(ParamArray lines As String())
            CommandLine.AddLines(lines)
            m_Quit = False
            Do Until m_Quit
                Dim line As String = CommandLine.ReadCommand()
                If line Is Nothing Then Exit Do
                RunCommand(line.Trim())
            Loop
        End Sub

        ''' <summary>
        ''' Registers every CommandMethod and LispFunction of the assembly by its global name, then
        ''' creates its IExtensionApplication and calls Initialize. An assembly already loaded is left as it is.
        ''' </summary>
        Public Shared Sub LoadPlugin(path As String)
            Dim asm As Reflection.Assembly = Reflection.Assembly.LoadFrom(IO.Path.GetFullPath(path))
            If Not Loaded.Add(asm) Then Return
            Dim types As Type()
            Try
                types = asm.GetTypes()
            Catch ex As Reflection.ReflectionTypeLoadException
                types = ex.Types.Where(Function(t) t IsNot Nothing).ToArray()
            End Try
            For Each t As Type In types
                For Each m As Reflection.MethodInfo In t.GetMethods(Reflection.BindingFlags.Public Or Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance Or Reflection.BindingFlags.Static Or Reflection.BindingFlags.DeclaredOnly)
                    For Each a As Reflection.CustomAttributeData In m.GetCustomAttributesData()
                        Dim names As String() = a.ConstructorArguments.Where(Function(c) c.ArgumentType Is GetType(String)).Select(Function(c) CStr(c.Value)).ToArray()
                        If a.AttributeType Is GetType(Runtime.CommandMethodAttribute) Then
                            Dim flags As Runtime.CommandFlags = 0
                            For Each c As Reflection.CustomAttributeTypedArgument In a.ConstructorArguments
                                If c.ArgumentType Is GetType(Runtime.CommandFlags) Then flags = CType(c.Value, Runtime.CommandFlags)
                            Next
                            ' (name) or (group, name, ...): the global name
                            Commands(If(names.Length = 1, names(0), names(1))) = New Command With {.Method = m, .Flags = flags}
                        ElseIf a.AttributeType Is GetType(Runtime.LispFunctionAttribute) Then
                            ApplicationServices.Core.Application.LispFunctions(names(0)) = m
                        End If
                    Next
                Next
            Next
            For Each t As Type In types
                If GetType(Runtime.IExtensionApplication).IsAssignableFrom(t) AndAlso Not t.IsAbstract Then
                    Dim app As Runtime.IExtensionApplication = CType(Activator.CreateInstance(t), Runtime.IExtensionApplication)
                    Applications.Add(app)
                    Try
                        app.Initialize()
                    Catch ex As System.Exception
                        Console.WriteLine("Initialize of " & t.FullName & " failed: " & ex.ToString())
                    End Try
                End If
            Next
        End Sub

        ''' <summary>Calls a plug-in method; an instance method on its class's object for the active document.</summary>
        Friend Shared Function CallMethod(m As Reflection.MethodInfo, args As Object()) As Object
            Dim target As Object = Nothing
            If Not m.IsStatic Then
                Dim key As Object = If(ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument, NoDocument)
                If Not Instances.ContainsKey(key) Then Instances(key) = New Dictionary(Of Type, Object)
                If Not Instances(key).ContainsKey(m.DeclaringType) Then Instances(key)(m.DeclaringType) = Activator.CreateInstance(m.DeclaringType, True)
                target = Instances(key)(m.DeclaringType)
            End If
            Try
                Return m.Invoke(target, args)
            Catch ex As Reflection.TargetInvocationException
                Global.System.Runtime.ExceptionServices.ExceptionDispatchInfo.Capture(ex.InnerException).Throw()
                Return Nothing
            End Try
        End Function

        Private Shared Sub RunCommand(text As String)
            If text = "" Then Return
            If text.StartsWith("(") Then
                Console.WriteLine("LISP is not available here: " & text)
                Return
            End If
            Dim name As String = text.TrimStart("_"c, "."c, "-"c).ToUpperInvariant()
            Try
                Select Case name
                    Case "LIST" : List()
                    Case "SAVEAS" : SaveAs()
                    Case "OPEN" : Open()
                    Case "QUIT" : Quit()
                    Case "CUILOAD" : CuiLoad()
                    Case "CUIUNLOAD" : CuiUnload()
                    Case "RIGHTCLICK" : RightClick()
                    Case Else
                        If Commands.ContainsKey(name) Then
                            Execute(name, Commands(name))
                        ElseIf ApplicationServices.Core.Application.IsSystemVariable(name) Then
                            SetVariable(name)
                        Else
                            Console.WriteLine("Unknown command """ & text.ToUpperInvariant() & """.")
                        End If
                End Select
            Catch ex As System.Exception
                Console.WriteLine()
                Console.WriteLine("Error in " & name & ": " & ex.ToString())
            End Try
        End Sub

        ''' <summary>
        ''' Runs a plug-in command. Without CommandFlags.Session it gets the active document locked,
        ''' after DocumentLockModeChanged (where a handler may veto it); without UsePickSet the
        ''' pickfirst set is cleared first.
        ''' </summary>
        Private Shared Sub Execute(name As String, cmd As Command)
            Dim doc As ApplicationServices.Document = ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
            Dim session As Boolean = (cmd.Flags And Runtime.CommandFlags.Session) <> 0
            If doc Is Nothing AndAlso Not session Then
                Console.WriteLine("No drawing is open.")
                Return
            End If
            If doc IsNot Nothing AndAlso (cmd.Flags And Runtime.CommandFlags.UsePickSet) = 0 Then doc.Editor.SetImpliedSelection(Nothing)
            Dim lock As ApplicationServices.DocumentLock = Nothing
            If Not session Then
                If Not ApplicationServices.Core.Application.DocumentManager.OnLockModeChanged(doc, name) Then
                    Console.WriteLine("Command " & name & " was vetoed.")
                    Return
                End If
                lock = doc.LockDocument()
            End If
            Try
                CallMethod(cmd.Method, New Object() {})
            Finally
                If lock IsNot Nothing Then lock.Dispose()
            End Try
        End Sub

        ' ---- host commands ----

        ''' <summary>Each entity of the current space: type, handle, layer, geometry and Xrecords.</summary>
        Private Shared Sub List()
            Dim doc As ApplicationServices.Document = ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
            If doc Is Nothing Then Return
            Dim db As DatabaseServices.Database = doc.Database
            Using tr As DatabaseServices.Transaction = db.TransactionManager.StartTransaction()
                Dim space As DatabaseServices.BlockTableRecord = tr.GetObject(db.CurrentSpaceId, DatabaseServices.OpenMode.ForRead)
                For Each id As DatabaseServices.ObjectId In space
                    If id.IsErased Then Continue For
                    Dim ent As DatabaseServices.Entity = TryCast(tr.GetObject(id, DatabaseServices.OpenMode.ForRead), DatabaseServices.Entity)
                    If ent Is Nothing Then Continue For
                    Console.WriteLine(ent.GetType().Name & "  handle " & ent.Handle.ToString() & "  layer " & ent.Layer)
                    For Each p As String In {"StartPoint", "EndPoint", "Center", "Radius", "StartAngle", "EndAngle", "Position", "Location", "Rotation", "Name", "TextString", "Contents", "Height", "TextHeight"}
                        Dim pi As Reflection.PropertyInfo = ent.GetType().GetProperty(p, Type.EmptyTypes)
                        If pi Is Nothing Then Continue For
                        Try
                            Console.WriteLine("    " & p & ": " & Convert.ToString(pi.GetValue(ent, Nothing), Globalization.CultureInfo.InvariantCulture))
                        Catch ex As System.Exception
                        End Try
                    Next
                    If TypeOf ent Is DatabaseServices.Polyline Then
                        Dim pl As DatabaseServices.Polyline = ent
                        Console.WriteLine("    Closed: " & pl.Closed)
                        For i As Integer = 0 To pl.NumberOfVertices - 1
                            Console.WriteLine("    Vertex " & i & ": " & pl.GetPoint3dAt(i).ToString())
                        Next
                    End If
                    If Not ent.ExtensionDictionary.IsNull Then
                        Dim dict As DatabaseServices.DBDictionary = tr.GetObject(ent.ExtensionDictionary, DatabaseServices.OpenMode.ForRead)
                        For Each e As DictionaryEntry In dict
                            Dim xr As DatabaseServices.Xrecord = TryCast(tr.GetObject(CType(e.Value, DatabaseServices.ObjectId), DatabaseServices.OpenMode.ForRead), DatabaseServices.Xrecord)
                            If xr Is Nothing OrElse xr.Data Is Nothing Then Continue For
                            Dim values As New List(Of String)
                            For Each tv As DatabaseServices.TypedValue In xr.Data
                                values.Add("(" & tv.TypeCode & " " & Convert.ToString(tv.Value, Globalization.CultureInfo.InvariantCulture) & ")")
                            Next
                            Console.WriteLine("    Xrecord " & e.Key.ToString() & ": " & String.Join(" ", values))
                        Next
                    End If
                Next
                tr.Commit()
            End Using
        End Sub

        Private Shared Sub SaveAs()
            Dim doc As ApplicationServices.Document = ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
            If doc Is Nothing Then Return
            Dim file As String = CommandLine.ReadInput("File name: ")
            If String.IsNullOrWhiteSpace(file) OrElse file.Trim().Equals("*cancel*", StringComparison.OrdinalIgnoreCase) Then Return
            Dim path As String = IO.Path.GetFullPath(file.Trim())
            doc.Database.SaveAs(path, DatabaseServices.DwgVersion.AC1027)
            doc.Name = path
            doc.MarkSaved()
            Console.WriteLine("Saved " & path & ".")
        End Sub

        Private Shared Sub Open()
            Dim file As String = CommandLine.ReadInput("File name: ")
            If String.IsNullOrWhiteSpace(file) OrElse file.Trim().Equals("*cancel*", StringComparison.OrdinalIgnoreCase) Then Return
            Dim doc As ApplicationServices.Document = ApplicationServices.Core.Application.DocumentManager.OpenFile(file.Trim(), False)
            Console.WriteLine("Opened " & doc.Name & ".")
        End Sub

        ''' <summary>A system variable's name typed as a command asks for its new value; Enter keeps it.</summary>
        Private Shared Sub SetVariable(name As String)
            Dim value As String = CommandLine.ReadInput("Enter new value for " & name & " <" & ApplicationServices.Core.Application.GetSystemVariable(name).ToString() & ">: ")
            If String.IsNullOrWhiteSpace(value) OrElse value.Trim().Equals("*cancel*", StringComparison.OrdinalIgnoreCase) Then Return
            Dim number As Short
            If Short.TryParse(value.Trim(), number) Then
                ApplicationServices.Core.Application.SetSystemVariable(name, number)
            Else
                ApplicationServices.Core.Application.SetSystemVariable(name, value.Trim())
            End If
        End Sub

        ''' <summary>Adds a partial menu file to the main menu file's list (see Customization/CustomizationSection.vb).</summary>
        Private Shared Sub CuiLoad()
            Dim file As String = CommandLine.ReadInput("Customization file: ")
            If String.IsNullOrWhiteSpace(file) OrElse file.Trim().Equals("*cancel*", StringComparison.OrdinalIgnoreCase) Then Return
            ' A full path is kept as written, so the plug-in finds it again in PartialCuiFiles.
            Dim path As String = If(IO.Path.IsPathRooted(file.Trim()), file.Trim(), IO.Path.GetFullPath(file.Trim()))
            If Not IO.File.Exists(path) Then
                Console.WriteLine("Customization file not found: " & path)
                Return
            End If
            Dim main As String = ApplicationServices.Core.Application.GetSystemVariable("MENUNAME").ToString() & ".cuix"
            If Not New Customization.CustomizationSection(main).PartialCuiFiles.Contains(path) Then IO.File.AppendAllLines(main, {path})
            Console.WriteLine("Customization file loaded: " & IO.Path.GetFileNameWithoutExtension(path))
        End Sub

        ''' <summary>Unloads the partial menus of the given group from the main menu's list: a menu file's group is its first line, else its file name.</summary>
        Private Shared Sub CuiUnload()
            Dim name As String = CommandLine.ReadInput("Customization group name: ")
            If String.IsNullOrWhiteSpace(name) Then Return
            Dim main As String = ApplicationServices.Core.Application.GetSystemVariable("MENUNAME").ToString() & ".cuix"
            If Not IO.File.Exists(main) Then Return
            IO.File.WriteAllLines(main, IO.File.ReadAllLines(main).Where(Function(l) Not CuiGroup(l.Trim()).Equals(name.Trim(), StringComparison.OrdinalIgnoreCase)).ToArray())
            Console.WriteLine("Customization group unloaded: " & name.Trim())
        End Sub

        Private Shared Function CuiGroup(file As String) As String
            Dim first As String = If(IO.File.Exists(file), IO.File.ReadLines(file).FirstOrDefault(), Nothing)
            Return If(String.IsNullOrWhiteSpace(first), IO.Path.GetFileNameWithoutExtension(file), first.Trim())
        End Function

        ''' <summary>
        ''' A right-click on the selected objects: the items that context menu extensions add for the
        ''' class of the first object are listed, and the one whose text is typed is clicked, with the
        ''' objects as the pickfirst set.
        ''' </summary>
        Private Shared Sub RightClick()
            Dim doc As ApplicationServices.Document = ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
            If doc Is Nothing Then Return
            Dim sel As EditorInput.PromptSelectionResult = doc.Editor.GetSelection()
            If sel.Status <> EditorInput.PromptStatus.OK Then Return
            Dim items As New List(Of Windows.MenuItem)
            Using tr As DatabaseServices.Transaction = doc.Database.TransactionManager.StartTransaction()
                Dim first As DatabaseServices.DBObject = tr.GetObject(sel.Value.GetObjectIds()(0), DatabaseServices.OpenMode.ForRead)
                For Each m As KeyValuePair(Of Runtime.RXClass, Windows.ContextMenuExtension) In ApplicationServices.Application.ContextMenus
                    If m.Key.IsInstance(first) Then items.AddRange(m.Value.MenuItems)
                Next
                tr.Commit()
            End Using
            Dim text As String = CommandLine.ReadInput("Menu item [" & String.Join("/", items.Select(Function(i) i.Text)) & "]: ")
            Dim item As Windows.MenuItem = items.FirstOrDefault(Function(i) i.Text.Equals(If(text, "").Trim(), StringComparison.OrdinalIgnoreCase))
            If item Is Nothing Then Return
            doc.Editor.SetImpliedSelection(sel.Value.GetObjectIds())
            doc.Editor.InContextMenu = True
            Try
                item.PerformClick()
            Finally
                doc.Editor.InContextMenu = False
            End Try
        End Sub

        ''' <summary>QuitWillStart, then the documents close, then each plug-in's Terminate.</summary>
        Private Shared Sub Quit()
            m_Quit = True
            ApplicationServices.Core.Application.OnQuitWillStart()
            For Each d As ApplicationServices.Document In ApplicationServices.Core.Application.DocumentManager
                ApplicationServices.Core.Application.DocumentManager.Close(d)
            Next
            For Each app As Runtime.IExtensionApplication In Applications
                app.Terminate()
            Next
        End Sub

    End Class

End Namespace
