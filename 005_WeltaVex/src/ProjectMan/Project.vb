' Wraps one sheet-set database (.dst) opened through the AutoCAD Sheet Set Manager COM library and
' presents its subsets as a project of floors, floor documentation and sheets. A Project needs a
' database from OpenProject or NewProject first; until then, and after CloseProject, CheckProject
' makes most members throw. Floors are child subsets of a container whose handle is kept in the
' sheet-set custom property "FloorHandle", each flagged with a "Floor" property and a "Height"
' value; a second container, found through "DocHandle", holds one documentation subset per floor,
' matched by floor name. Edits run inside the counted Lock/Unlock pair, which nests so helpers
' called from a locked method reuse the outer lock. Custom property values go through
' SetCustomProperty and GetCustomProperty, which store Integer and Double values as prefixed
' strings and turn them back into numbers.
Option Compare Text

Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Runtime

Imports ACSMCOMPONENTS19Lib
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports System.IO

Imports Microsoft.VisualBasic
Imports System
Imports System.Windows.Forms
Imports LicenceWrapper

Namespace ProjectMan
Public Class Project

    ''' <summary>
    ''' Nesting depth of Lock calls. Only the step from 0 to 1 takes the database lock, and only the
    ''' step from 1 back to 0 releases it.
    ''' </summary>
    Private m_LockCount As Integer = 0

    ''' <summary>
    ''' Created with the instance and set to Nothing by CloseProject, after which CheckProject
    ''' fails.
    ''' </summary>
    Private m_SheetSetMgr As ACSMCOMPONENTS19Lib.IAcSmSheetSetMgr = _
       New ACSMCOMPONENTS19Lib.AcSmSheetSetMgr
    Private m_SheetDb As ACSMCOMPONENTS19Lib.IAcSmDatabase
    ''' <summary>
    ''' Path of the open .dst, set only after a successful open or create; ReloadProject,
    ''' CheckIsFilename and FileName read it.
    ''' </summary>
    Private m_FileName As String

    Public Sub New()

    End Sub
    ''' <summary>
    ''' Guard called first by most members: it throws unless both the manager and an open database
    ''' are present.
    ''' </summary>
    Public Sub CheckProject()
        If (m_SheetSetMgr Is Nothing) Then Throw New System.Exception("Lapkészlet kezelő nincs beálítva!")
        If (m_SheetDb Is Nothing) Then Throw New System.Exception("Lapkészlet adatbázis nincs beállítva!")
    End Sub


        '''' <summary>
        '''' Opens the project
        '''' </summary>
        '''' <param name="filename"></param>
        '''' <remarks></remarks>
    Public Sub OpenProject(ByVal filename As String)
        Try
            ' The second argument False is passed unchanged to the manager's OpenDatabase.
            m_SheetDb = m_SheetSetMgr.OpenDatabase(filename, False)
        Catch ex As System.Exception
            ' Any failure becomes a plain exception with the original message appended directly
            ' after the fixed text, and m_FileName keeps its old value.
            Throw New System.Exception("Nem tudok projektet megnyitni!" & ex.Message)
        End Try
        m_FileName = filename
    End Sub


        '''' <summary>
        '''' Create a new project
        '''' </summary>
        '''' <param name="name"></param>
        '''' <param name="desc"></param>
        '''' <remarks></remarks>
    Public Sub NewProject(ByVal name As String, ByVal path As String, ByVal desc As String)
        Dim DocPathUseOK As Integer
        Dim FullFileName As String


        ' A path that already ends in a backslash gets no second one before the project folder
        ' name. An empty or one-character path gives InStr a start position below 1, which InStr
        ' rejects.
        DocPathUseOK = Len(path)

        ' Example: "C:\Proj\" has length 8, and searching from 7 finds "\" at 8, so nothing is
        ' added. "C:\Proj" has length 7, the search from 6 returns 0, so a backslash is inserted
        ' before name.
        If InStr(DocPathUseOK - 1, path, "\", CompareMethod.Text) = DocPathUseOK Then
            path = path & name
        Else
            path = path & "\" & name
        End If
        ' CreateDirectory does not fail when the folder already exists; the .dst is then created
        ' inside it as name.dst.
        Directory.CreateDirectory(path)
        FullFileName = path & "\" & name & ".dst"

        m_SheetDb = m_SheetSetMgr.CreateDatabase(FullFileName, "", True)
        m_FileName = FullFileName
        ' Lock can only run once m_SheetDb is assigned, because it calls CheckProject and locks
        ' that database.
        Lock()
        Try
            SheetSet.SetName(name)
            SheetSet.SetDesc(desc)

            'Setting a new sheet location
            Dim fRef As AcSmFileReference = New _
              AcSmFileReference()
            fRef = New AcSmFileReference()
            fRef.InitNew(SheetSet)
            fRef.SetFileName(path)
            ' The new project folder becomes the sheet set's new-sheet location; AddSheet refuses
            ' to add sheets while this is missing.
            SheetSet.SetNewSheetLocation(fRef)

            'Logolás
            DataCollector.AddToXML(My.Application.Info.DirectoryPath & "\licenseeventlog.xml", "Provision", "Projects", "Count", "1")

        Finally
            Unlock()
        End Try


    End Sub

        '''' <summary>
        '''' Reloads the project
        '''' </summary>
        '''' <remarks></remarks>
    Public Sub ReloadProject()
        ' Reopens the file recorded by OpenProject or NewProject and replaces m_SheetDb without
        ' calling CheckProject.
        m_SheetDb = m_SheetSetMgr.OpenDatabase(m_FileName, False)
    End Sub


    Public Sub CloseProject()
        CheckProject()
        ' The manager's Close takes the concrete AcSmDatabase type, hence the cast.
        m_SheetSetMgr.Close(CType(m_SheetDb, AcSmDatabase))
        m_SheetDb = Nothing
        ' Clearing the manager as well makes this instance unusable: CheckProject throws from now
        ' on.
        m_SheetSetMgr = Nothing
    End Sub

        '''' <summary>
        '''' Retrieves the document of the specified sheet
        '''' </summary>
        '''' <param name="handle">Handle of the sheet</param>
        '''' <returns>Document object of the sheet or nothing if document is not opened</returns>
        '''' <remarks></remarks>
    Public Function GetDocumentOfSheet(ByVal handle As String) As Autodesk.AutoCAD.ApplicationServices.Document
        ' Resolves the handle anywhere in the sheet-set tree; an unknown handle gives Nothing.
        Dim sheet As IAcSmSheet = GetComponentByHandle(handle)
        If sheet Is Nothing Then Return Nothing

        For Each doc As Autodesk.AutoCAD.ApplicationServices.Document In Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager
            If Not String.IsNullOrEmpty(sheet.GetLayout.GetFileName) And Not String.IsNullOrEmpty(doc.Database.Filename) Then
                ' Full paths are compared with String.Equals, which is case-sensitive even under
                ' Option Compare Text; FullName only turns each path into an absolute one.
                If My.Computer.FileSystem.GetFileInfo(doc.Database.OriginalFileName).FullName.Equals(My.Computer.FileSystem.GetFileInfo(sheet.GetLayout.GetFileName).FullName) Then
                    Return doc
                End If
            End If
        Next
        Return Nothing
    End Function

    Public Sub SetProperty(ByVal name As String, ByVal value As Object)
        SetCustomProperty(name, value, SheetSet)
    End Sub
    Public Function GetProperty(ByVal name As String) As Object
        Return GetCustomProperty(name, SheetSet)
    End Function
    ''' <summary>
    ''' Turns a missing property into ""; decoded numbers come back as text, e.g. a stored Integer
    ''' 12 gives "12".
    ''' </summary>
    Public Function GetPropertyStr(ByVal name As String) As String
        Dim ret As Object = GetCustomProperty(name, SheetSet)
        If ret Is Nothing Then Return ""
        Return ret.ToString
    End Function

    Public Function AddSheet(ByVal name As String, ByVal desc As String, ByVal title As String, ByVal number As String, Optional ByVal subset As IAcSmSubset = Nothing, Optional ByVal layoutName As String = "", Optional ByVal layoutDWGPath As String = "") As ACSMCOMPONENTS19Lib.IAcSmSheet
        CheckProject()
        Lock()
        Try
            Dim sheets As IAcSmSheetSet = SheetSet
            ' An empty title falls back to the sheet name.
            If title.Equals("") Then title = name
            ' NewProject sets this location; without it no sheet file location exists for the new
            ' sheet.
            If (sheets.GetNewSheetLocation() Is Nothing) Then Throw New System.Exception("Nem tudok lapot hozzáadni!")
            Dim sheet As AcSmSheet
            ' The current default template layout is saved so the Finally block can put it back
            ' whatever happens.
            Dim prevLayout As AcSmAcDbLayoutReference = sheets.GetDefDwtLayout
            Try
                Dim pLayout As _
                   New AcSmAcDbLayoutReference()
                pLayout.InitNew(SheetSet)
                pLayout.SetName("PL-HC_template.dwt")

                ' layoutDWGPath is appended directly to the application folder, so it must begin
                ' with a backslash, e.g. "\Template\x.dwt".
                If layoutDWGPath <> "" Then
                    pLayout.SetFileName(My.Application.Info.DirectoryPath & layoutDWGPath)
                Else
                    pLayout.SetFileName(My.Application.Info.DirectoryPath & "\Template\" & "PL-HC_template.dwt")
                End If


                ' The reference name picks the layout inside the template file: layoutName, or the
                ' fixed default when layoutName is empty.
                If layoutName <> "" Then
                    pLayout.SetName(layoutName)
                Else
                    pLayout.SetName("PL-HC plan")
                End If

                ' AddNewSheet builds the sheet from the sheet set's default template layout, so
                ' the chosen template is installed just for this call.
                SheetSet.SetDefDwtLayout(pLayout)

                ' Without a subset the sheet goes under the root sheet set; otherwise it is
                ' created and inserted in that subset.
                If subset Is Nothing Then
                    sheet = sheets.AddNewSheet(name, desc)
                    sheet.SetTitle(title)
                    sheet.SetNumber(number)
                    sheets.InsertComponent(sheet, Nothing)
                Else
                    sheet = subset.AddNewSheet(name, desc)
                    sheet.SetTitle(title)
                    sheet.SetNumber(number)
                    subset.InsertComponent(sheet, Nothing)
                End If

            Finally
                ' Restores the earlier default, or clears it when there was none, even if adding
                ' the sheet failed.
                If prevLayout IsNot Nothing Then
                    SheetSet.SetDefDwtLayout(prevLayout)
                Else
                    SheetSet.SetDefDwtLayout(Nothing)
                End If
            End Try
            Return sheet
        Finally
            Unlock()
        End Try

    End Function
    ''' <summary>
    ''' Creates the subset under the given parent, or under the root sheet set when no parent is
    ''' passed.
    ''' </summary>
    Public Function AddSubSet(ByVal name As String, ByVal desc As String, Optional ByVal subset As IAcSmSubset = Nothing) As IAcSmSubset
        CheckProject()

        Lock()
        Try
            If subset Is Nothing Then subset = SheetSet

            Return subset.CreateSubset(name, desc)
        Finally
            Unlock()
        End Try

    End Function


    ''' <summary>
    ''' Depth-first search for a subset by handle. Only subsets are matched and only subsets are
    ''' descended into. The first match wins, and Nothing means not found below the start.
    ''' </summary>
    Public Function SelectSubSet(ByVal handle As String, Optional ByVal subset As IAcSmSubset = Nothing) As IAcSmSubset
        CheckProject()
        Lock()
        Try
            If subset Is Nothing Then subset = SheetSet

            Dim subSetIt As IAcSmEnumComponent = _
                subset.GetSheetEnumerator
            Dim ss As IAcSmComponent = subSetIt.Next
            While Not ss Is Nothing
                ' Option Compare Text makes this type-name test case-insensitive.
                If ss.GetTypeName = "AcSmSubset" Then
                    If ss.GetObjectId.GetHandle.Equals(handle) Then
                        Return ss
                    Else
                        Dim retssubset As IAcSmSubset = SelectSubSet(handle, ss)
                        If Not retssubset Is Nothing Then
                            Return retssubset
                        End If
                    End If
                End If
                ss = subSetIt.Next
            End While
            Return Nothing
        Finally
            Unlock()
        End Try
    End Function

    ''' <summary>
    ''' Unlike SelectSubSet, this search can return a sheet as well as a subset.
    ''' </summary>
    Friend Function GetComponentByHandle(ByVal handle As String) As IAcSmComponent
        CheckProject()
        Lock()
        Try
            Dim SheetSubSetIter As IAcSmEnumComponent = _
    SheetSet.GetSheetEnumerator()
            Return FindComponentByHandle(SheetSubSetIter, handle)
        Finally
            Unlock()
        End Try
    End Function

    Private Function FindComponentByHandle( _
       ByVal ssNodes As IAcSmEnumComponent, ByVal handle As String _
     ) As ACSMCOMPONENTS19Lib.IAcSmComponent

        ' Consumes the enumerator passed in, descending into each subset as it is met, so a match
        ' in an earlier subset is returned before later siblings are visited.
        Dim ssNode As IAcSmComponent = ssNodes.Next
        Do While Not ssNode Is Nothing

            If ssNode.GetObjectId.GetHandle.Equals(handle) Then
                Return ssNode
            End If

            If (ssNode.GetTypeName = "AcSmSubset") Then

                Dim ssSubSetIter As IAcSmEnumComponent = _
                    CType(ssNode, AcSmSubset).GetSheetEnumerator

                Dim ssSubSSNode As IAcSmComponent = _
                   FindComponentByHandle(ssSubSetIter, handle)

                If (Not ssSubSSNode Is Nothing) Then
                    Return ssSubSSNode
                End If
            End If
            ssNode = ssNodes.Next
        Loop
        Return Nothing
    End Function

    ''' <summary>
    ''' Brings the direct child subsets of the floor container in line with flrs: subsets whose
    ''' handle is not in the list are removed, and each listed floor is found or created, then
    ''' flagged and given its name and height.
    ''' </summary>
    Friend Sub UpdateFloors(ByVal floors As IAcSmSubset, ByVal flrs As List(Of Floor))
        CheckProject()
        Lock()
        Try
            SetCustomProperty("AllFloors", True, floors)
            ' Removal waits until enumeration ends so the enumerator never walks a collection that
            ' is changing.
            Dim deletelist As New List(Of IAcSmComponent)

            Dim subSetIt As IAcSmEnumComponent = _
                   floors.GetSheetEnumerator
            Dim ss As IAcSmComponent = subSetIt.Next
            While Not ss Is Nothing
                If ss.GetTypeName = "AcSmSubset" Then
                    For Each flr As Floor In flrs
                        ' Example: children A, B, C with flrs holding the handles of A and C
                        ' leaves only B in deletelist.
                        If flr.Handle.Equals(ss.GetObjectId.GetHandle) Then
                            ss = subSetIt.Next
                            GoTo cont
                        End If
                    Next
                    deletelist.Add(ss)
                End If
                ss = subSetIt.Next
cont:
            End While
            For Each delss As IAcSmSubset In deletelist
                floors.RemoveSubset(delss)
            Next


            For Each flr As Floor In flrs
                ' The lookup is recursive, so a floor's subset is also found below the direct
                ' children.
                Dim s As IAcSmSubset = SelectSubSet(flr.Handle, floors)
                If s Is Nothing Then
                    ' A newly created subset gets its own handle; flr.Handle is not updated with
                    ' it.
                    s = AddSubSet(flr.Name, flr.Name, floors)
                End If
                ' Runs under the outer lock, so the nested Lock in SetCustomProperty only raises
                ' the count.
                SetCustomProperty("Floor", True, s)
                s.SetName(flr.Name)
                SetCustomProperty("Height", flr.Height, s)
            Next
        Finally
            Unlock()
        End Try
    End Sub

    ''' <summary>
    ''' Finds which floor and sheet an open document belongs to by walking every floor's sheets;
    ''' both outputs stay "" when nothing matches.
    ''' </summary>
    Public Sub GetHandlesOfDocument(ByVal doc As Autodesk.AutoCAD.ApplicationServices.Document, ByRef floor_handle As String, ByRef handle As String)
        floor_handle = ""
        handle = ""

        For Each flr As Floor In Floors
            For Each sh As Sheet In Sheets(flr.Handle)
                Dim d As Autodesk.AutoCAD.ApplicationServices.Document = GetDocumentOfSheet(sh.Handle)
                If d Is Nothing Then GoTo cont
                ' A match is either the very same Database object or a database with the same file
                ' name.
                If d.Database.Equals(doc.Database) Then
                    floor_handle = flr.Handle
                    handle = sh.Handle
                    Exit Sub
                ElseIf d.Database.Filename.Equals(doc.Database.Filename) Then
                    floor_handle = flr.Handle
                    handle = sh.Handle
                    Exit Sub
                End If
cont:
            Next
        Next
    End Sub

    ''' <summary>
    ''' Returns the documentation subset for a floor. The top-level documentation container is
    ''' created on first use and its handle stored in "DocHandle"; the floor's own subset below it
    ''' is found by name or created.
    ''' </summary>
    Public Function GetDocumentationOfFloor(ByVal floor_handle As String) As IAcSmSubset
        CheckProject()


        ' GetProperty returns Object, which is converted implicitly to String here.
        Dim docHandle As String = GetProperty("DocHandle")
        Dim docSubSet As IAcSmSubset

        If docHandle Is Nothing OrElse docHandle.Equals("") Then
            docSubSet = AddSubSet("Dokumentáció", "Dokumentáció")
            SetProperty("DocHandle", docSubSet.GetObjectId.GetHandle)
        Else
            docSubSet = SelectSubSet(docHandle)
        End If
        SetCustomProperty("AllDocs", True, docSubSet)
        ' The floor must exist under the floor container; otherwise Nothing is returned, after the
        ' container may already have been created.
        Dim flr As Floor = Me.FloorByHandle(floor_handle)
        If flr Is Nothing Then Return Nothing

        Dim subSetIt As IAcSmEnumComponent = _
        docSubSet.GetSheetEnumerator
        Dim ss As IAcSmComponent = subSetIt.Next
        While Not ss Is Nothing
            ' Documentation subsets are matched to floors by name, not by handle.
            If ss.GetTypeName = "AcSmSubset" AndAlso ss.GetName.Equals(flr.Name) Then
                Exit While
            End If
            ss = subSetIt.Next
        End While

        If ss Is Nothing Then
            ss = AddSubSet(flr.Name, flr.Name, docSubSet)
        End If

        SetCustomProperty("Floor", True, ss)
        ' SetName is a database edit and needs the lock; SetCustomProperty takes its own.
        Lock()
        Try
            ss.SetName(flr.Name)
        Finally
            Unlock()
        End Try
        SetCustomProperty("Height", flr.Height, ss)
        Return TryCast(ss, IAcSmSubset)

    End Function

    ''' <summary>
    ''' Removes every direct sheet of ss named filename, closing open documents whose name contains
    ''' that text without saving, then adds a fresh sheet with name, description and title all set
    ''' to filename.
    ''' </summary>
    Function CreateOrReplaceSheet(ByVal ss As IAcSmSubset, ByVal filename As String) As IAcSmSheet
        CheckProject()

        Dim subSetIt As IAcSmEnumComponent = ss.GetSheetEnumerator
        Dim sheet As IAcSmComponent = subSetIt.Next
        Do While Not sheet Is Nothing
            If sheet.GetName.Equals(filename) Then

                For Each doc As Autodesk.AutoCAD.ApplicationServices.Document In Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager
                    ' Contains is a case-sensitive substring test, so a document whose name merely
                    ' includes filename is closed too; close errors are ignored.
                    If doc.Name.Contains(filename) Then
                        Try
                            doc.CloseAndDiscard()
                        Catch
                        End Try
                    End If
                Next
                Lock()
                Try
                    ss.RemoveSheet(CType(sheet, AcSmSheet))
                Finally
                    Unlock()
                End Try
            End If

            sheet = subSetIt.Next
        Loop
        ' AddSheet receives ss as the subset, so the new sheet is placed in the same subset as the
        ' removed one.
        Return AddSheet(filename, filename, filename, "", ss)

    End Function


    Friend Sub UpdateDocs(ByVal floors As IAcSmSubset, ByVal flrs As List(Of Floor))
        CheckProject()
        Lock()
        Try
            ' Same pruning as UpdateFloors, but for the documentation container, whose subsets
            ' are matched to the floors by name as GetDocumentationOfFloor makes them.
            SetCustomProperty("AllDocs", True, floors)
            Dim deletelist As New List(Of IAcSmComponent)

            Dim subSetIt As IAcSmEnumComponent = _
                   floors.GetSheetEnumerator
            Dim ss As IAcSmComponent = subSetIt.Next
            While Not ss Is Nothing
                If ss.GetTypeName = "AcSmSubset" Then
                    For Each flr As Floor In flrs
                        ' String.Equals here is case-sensitive, unlike the type-name test above.
                        If flr.Name.Equals(ss.GetName) Then
                            ss = subSetIt.Next
                            GoTo cont
                        End If
                    Next
                    deletelist.Add(ss)
                End If
                ss = subSetIt.Next
cont:
            End While
            For Each delss As IAcSmSubset In deletelist
                floors.RemoveSubset(delss)
            Next


            For Each flr As Floor In flrs

            Next
        Finally
            Unlock()
        End Try


    End Sub


    ''' <summary>
    ''' Reentrant lock. A nested call only raises the count; the first call requires the database to
    ''' be fully unlocked and throws otherwise, including when it is locked elsewhere.
    ''' </summary>
    Public Sub Lock()
        CheckProject()
        If m_LockCount > 0 Then
            m_LockCount += 1
            Return
        End If

        Dim status As AcSmLockStatus = m_SheetDb.GetLockStatus

        If status <> AcSmLockStatus.AcSmLockStatus_UnLocked Then
            Throw New System.Exception("Nem tudom rögzíteni a projektet%!")
        End If
        ' The database is passed as its own locking object, and UnlockDb below receives the same
        ' object.
        m_SheetDb.LockDb(m_SheetDb)
        m_LockCount += 1
    End Sub
    ''' <summary>
    ''' Each Unlock must pair with an earlier Lock. An extra one throws, and the database is
    ''' released only when the count returns to zero.
    ''' </summary>
    Public Sub Unlock()
        CheckProject()
        If m_LockCount = 0 Then
            Throw New System.Exception("Nem tudom a feloldani a projektet%!")
        End If
        m_LockCount -= 1
        If m_LockCount = 0 Then
            ' The second argument True is passed to UnlockDb on the last release, after all nested
            ' edits.
            m_SheetDb.UnlockDb(m_SheetDb, True)
        End If
    End Sub

    Private Class HideString
        Public value As String
    End Class

    ''' <summary>
    ''' Compares absolute full paths with case-sensitive String.Equals.
    ''' </summary>
    Public Function CheckIsFilename(ByVal name As String) As Boolean
        Return My.Computer.FileSystem.GetFileInfo(name).FullName.Equals(My.Computer.FileSystem.GetFileInfo(m_FileName).FullName)
    End Function

    ReadOnly Property FileName() As String
        Get
            Return m_FileName
        End Get
    End Property

    ''' <summary>
    ''' Floor values are read from a floor subset's name, handle and "Height" property.
    ''' </summary>
    Public Class Floor
        Public Name As String
        Public Handle As String
        Public Height As Integer
    End Class

    Public Class Sheet
        Public Name As String
        Public Handle As String
    End Class

    ''' <summary>
    ''' Default property, so project(handle) returns a floor. Only direct children of the floor
    ''' container flagged "Floor" are checked; a missing container property or unknown handle gives
    ''' Nothing.
    ''' </summary>
    Default Public ReadOnly Property FloorByHandle(ByVal h As String) As Floor
        Get
            Dim flrsubsethandle As String = GetProperty("FloorHandle")
            If Not flrsubsethandle Is Nothing AndAlso Not flrsubsethandle.Equals("") Then
                Dim flrsubset As IAcSmSubset = SelectSubSet(flrsubsethandle)
                Dim subSetIt As IAcSmEnumComponent = _
                    flrsubset.GetSheetEnumerator
                Dim ss As IAcSmComponent = subSetIt.Next
                While Not ss Is Nothing
                    ' A missing "Floor" property comes back as Nothing, which AndAlso treats as
                    ' False.
                    If ss.GetTypeName = "AcSmSubset" AndAlso GetCustomProperty("Floor", ss) AndAlso ss.GetObjectId.GetHandle.Equals(h) Then
                        Dim flr As New Floor
                        flr.Name = ss.GetName
                        flr.Height = GetCustomProperty("Height", ss)
                        flr.Handle = ss.GetObjectId.GetHandle
                        Return flr
                    End If
                    ss = subSetIt.Next
                End While
            End If
            Return Nothing
        End Get
    End Property

    ''' <summary>
    ''' Lists every direct child subset of the floor container flagged "Floor", in enumeration
    ''' order; an empty list when "FloorHandle" is unset.
    ''' </summary>
    Public ReadOnly Property Floors() As List(Of Floor)
        Get
            Dim ret As New List(Of Floor)

            Dim flrsubsethandle As String = GetProperty("FloorHandle")
            If Not flrsubsethandle Is Nothing AndAlso Not flrsubsethandle.Equals("") Then
                Dim flrsubset As IAcSmSubset = SelectSubSet(flrsubsethandle)
                Dim subSetIt As IAcSmEnumComponent = _
                    flrsubset.GetSheetEnumerator
                Dim ss As IAcSmComponent = subSetIt.Next
                While Not ss Is Nothing
                    If ss.GetTypeName = "AcSmSubset" AndAlso GetCustomProperty("Floor", ss) Then
                        Dim flr As New Floor
                        flr.Name = ss.GetName
                        flr.Height = GetCustomProperty("Height", ss)
                        flr.Handle = ss.GetObjectId.GetHandle
                        ret.Add(flr)
                    End If
                    ss = subSetIt.Next
                End While
            End If
            Return ret
        End Get
    End Property

        ''' <summary>
        ''' Returns the direct sheets of the subset with this handle found under the floor
        ''' container, plus the documentation container's direct sheets when the handle is
        ''' "DocHandle" itself.
        ''' </summary>
        ReadOnly Property Sheets(ByVal handle As String) As List(Of Sheet)
        Get
            Dim ret As New List(Of Sheet)

            Dim flrsubsethandle As String = GetProperty("FloorHandle")
            If Not flrsubsethandle Is Nothing AndAlso Not flrsubsethandle.Equals("") Then
                Dim flrsubset As IAcSmSubset = SelectSubSet(flrsubsethandle)

                ' Recursive lookup, so a subset nested deeper in the floor container also
                ' qualifies.
                Dim subset As IAcSmSubset = SelectSubSet(handle, flrsubset)
                If Not subset Is Nothing Then
                    Dim subSetIt As IAcSmEnumComponent = subset.GetSheetEnumerator
                    Dim ss As IAcSmComponent = subSetIt.Next
                    While Not ss Is Nothing
                        If ss.GetTypeName = "AcSmSheet" Then
                            Dim sh As New Sheet
                            sh.Name = ss.GetName
                            sh.Handle = ss.GetObjectId.GetHandle
                            ret.Add(sh)
                        End If
                        ss = subSetIt.Next
                    End While
                End If
            End If
            flrsubsethandle = GetProperty("DocHandle")
            ' Under Option Compare Text this = test ignores case, unlike the String.Equals checks
            ' elsewhere.
            If flrsubsethandle = handle AndAlso Not flrsubsethandle Is Nothing AndAlso Not flrsubsethandle.Equals("") Then
                Dim flrsubset As IAcSmSubset = SelectSubSet(flrsubsethandle)

                If Not flrsubset Is Nothing Then
                    Dim subSetIt As IAcSmEnumComponent = flrsubset.GetSheetEnumerator
                    Dim ss As IAcSmComponent = subSetIt.Next
                    While Not ss Is Nothing
                        If ss.GetTypeName = "AcSmSheet" Then
                            Dim sh As New Sheet
                            sh.Name = ss.GetName
                            sh.Handle = ss.GetObjectId.GetHandle
                            ret.Add(sh)
                        End If
                        ss = subSetIt.Next
                    End While
                End If
            End If
            Return ret

        End Get
    End Property


    Public ReadOnly Property Name() As String
        Get
            CheckProject()
            Return SheetSet.GetName
        End Get
    End Property

    Public ReadOnly Property Desc() As String
        Get
            CheckProject()
            Return SheetSet.GetDesc
        End Get
    End Property

    ''' <summary>
    ''' Root sheet set of the open database; checked on every access.
    ''' </summary>
    Friend ReadOnly Property SheetSet() As IAcSmSheetSet
        Get
            CheckProject()
            Return m_SheetDb.GetSheetSet
        End Get
    End Property

    ''' <summary>
    ''' Writes one named value into a component's custom property bag under the lock, replacing any
    ''' value of that name.
    ''' </summary>
    Friend Sub SetCustomProperty(ByVal name As String, ByVal value As Object, ByVal component As IAcSmComponent, Optional ByVal propFlags As PropertyFlags = PropertyFlags.EMPTY)
        CheckProject()
        Lock()
        Try
            Dim cpBag As IAcSmCustomPropertyBag = component.GetCustomPropertyBag()
            Dim cpValue As AcSmCustomPropertyValue = _
               New AcSmCustomPropertyValue()
            cpValue.InitNew(cpBag)
            cpValue.SetFlags(propFlags)

            ' Integer and Double are stored as text behind distinct marker characters so
            ' GetCustomProperty can restore the type; CType to String formats with the current
            ' culture.
            If TypeOf value Is Integer Then
                value = Convert.ToChar(176) & CType(value, String)
            ElseIf TypeOf value Is Double Then
                value = Convert.ToChar(177) & CType(value, String)
            End If

            cpValue.SetValue(value)
            cpBag.SetProperty(name, cpValue)
        Finally
            Unlock()
        End Try
    End Sub


    ''' <summary>
    ''' Reads a custom property and turns marker-prefixed text back into numbers. Example: 12 stored
    ''' by SetCustomProperty becomes the Integer marker plus "12", and reading it returns the
    ''' Integer 12. A property not found gives Nothing.
    ''' </summary>
    Friend Function GetCustomProperty(ByVal name As String, ByVal component As IAcSmComponent) As Object
        CheckProject()
        Dim cpBag As AcSmCustomPropertyBag = component.GetCustomPropertyBag()
        Dim cp As AcSmCustomPropertyValue = cpBag.GetProperty(name)
        If (Not cp Is Nothing) Then
            Dim value As Object = cp.GetValue
            If TypeOf value Is String AndAlso CType(value, String).Length > 0 Then
                ' Only the first character is examined; values without a marker fall through to
                ' the "_i"/"_d" prefixes below.
                Select Case Asc(CType(value, String)(0))
                    Case 176 'lel kell vegyem az els karaktert!
                        Return CInt(CType(value, String).Substring(1))
                    Case 177 'lel kell vegyem az els karaktert!
                        Try
                            Return CDbl(CType(value, String).Substring(1))
                        Catch notype As System.Exception
                            Return FormSupport.ToDouble(CType(value, String).Substring(1))
                        End Try

                    Case Else
                        Dim st As String = CType(value, String)
                        ' Text starting with "_i" or "_d" (any case, through Option Compare Text)
                        ' is also read as Integer or Double, e.g. "_i5" gives 5.
                        If st.Length > 1 AndAlso st.Substring(0, 2) = "_i" Then
                            Return CInt(CType(value, String).Substring(2))
                        ElseIf st.Length > 1 AndAlso st.Substring(0, 2) = "_d" Then
                            Try
                                Return CDbl(CType(value, String).Substring(2))
                            Catch notype As System.Exception
                                Return FormSupport.ToDouble(CType(value, String).Substring(2))
                            End Try
                        Else
                            Return value
                        End If

                End Select
            Else
                Return value
            End If

        End If

        Return Nothing
    End Function

    ''' <summary>
    ''' Hands the tree refresh to the shared ProjectManager instance.
    ''' </summary>
    Public Sub RefreshTree()
        ProjectMan.ProjectManager.Instance.RefreshTree()
    End Sub
End Class

End Namespace
