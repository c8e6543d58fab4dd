' Keeps the plugin wired to AutoCAD's document collection. InitializeDocumentManager attaches an
' entity context menu, subscribes to document create, destroy and lock-mode events, hooks the
' active document and loads stored tables. FinalizeDocumentManager saves the user tables and then
' reverses those steps. Each hooked document gets a DocumentModificationHandler for erased
' objects, and its editor selection events feed one shared properties palette, which
' ShowExtendedProperties builds on first use. Lock changes for hcad_ commands run a licence check
' until one passes, and the class is a lazily created singleton.
Option Compare Text

Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Windows
Imports WeltaVex.Objects
Imports WeltaVex.Drawing
Imports WeltaVex.Drawing.DrawingManager
Imports Licence.Licencing


Namespace Document
Partial Public NotInheritable Class DocumentManager

    Partial Private Class DocumentModificationHandler


        Private m_Document As Autodesk.AutoCAD.ApplicationServices.Document

        ''' <summary>
        ''' Subscribes at once, so every instance needs a later Finish call to stop receiving erase
        ''' notifications from this database.
        ''' </summary>
        Public Sub New(ByVal doc As Autodesk.AutoCAD.ApplicationServices.Document)
            m_Document = doc
            AddHandler m_Document.Database.ObjectErased, _
              AddressOf OnDatabaseErased
        End Sub


        Private Delegate Sub OnDeletion _
          (ByVal id As ObjectId, ByVal doc As Autodesk.AutoCAD.ApplicationServices.Document)

        Public Sub Finish()
            RemoveHandler m_Document.Database.ObjectErased, _
              AddressOf OnDatabaseErased
        End Sub


        Private Delegate Sub OnModification _
          (ByVal id As ObjectId, ByVal doc As Autodesk.AutoCAD.ApplicationServices.Document)

    End Class


    ''' <summary>
    ''' Adds two items to the right-click menu of entities: one opens the properties palette for a
    ''' selection, the other opens the editor that matches the selected object's type.
    ''' </summary>
    Private Class ExtendedPropertiesContectMenu

        ''' <summary>
        ''' Kept so that Detach removes the same extension instance that Attach registered.
        ''' </summary>
        Private Shared cme As ContextMenuExtension

        Public Shared Sub Attach()
            cme = New ContextMenuExtension()
            Dim mi As MenuItem = New MenuItem("PlanPipe tulajdonságok")
            AddHandler mi.Click, AddressOf OnExtendedProperties
            cme.MenuItems.Add(mi)
            mi = New MenuItem("PlanPipe szerkesztés")
            AddHandler mi.Click, AddressOf OnEdit
            cme.MenuItems.Add(mi)
            Dim rxc As RXClass = RXObject.GetClass(GetType(Entity))
            Application.AddObjectContextMenuExtension(rxc, cme)
        End Sub

        Public Shared Sub Detach()
            Dim rxc As RXClass = RXObject.GetClass(GetType(Entity))
            Application.RemoveObjectContextMenuExtension(rxc, cme)
        End Sub

        Private Shared Sub OnExtendedProperties(ByVal o As Object, ByVal e As System.EventArgs)
            Dim doc As Autodesk.AutoCAD.ApplicationServices.Document = Application.DocumentManager.MdiActiveDocument
            ' The result is passed on even when the prompt is cancelled, and
            ' ShowExtendedProperties then only shows the palette without changing its contents.
            Dim psr As PromptSelectionResult = doc.Editor.GetSelection()
            DocumentManager.Instance.ShowExtendedProperties(doc, psr)
        End Sub

        Private Shared Sub OnEdit(ByVal o As Object, ByVal e As System.EventArgs)
            Try
                Dim doc As Autodesk.AutoCAD.ApplicationServices.Document = Application.DocumentManager.MdiActiveDocument
                Dim psr As PromptSelectionResult = doc.Editor.GetSelection()
                If psr.Status <> PromptStatus.OK Then Throw New System.Exception("Az elem nem szerkeszthető!")
                ' Objects are handled in order. The first one that cannot be wrapped or has no
                ' editor throws, so later objects are skipped, while editors already opened stay
                ' open.
                For Each so As SelectedObject In psr.Value
                    Dim t As Type = Nothing
                    ' The cache is opened for each object and closed with EndCache on success, or
                    ' with AbortCache before rethrowing, so a failed lookup leaves no cache
                    ' session open.
                    WrapperCache.Instance.StartCache(doc)
                    Try
                        Dim w As Wrapper = WrapperCache.Instance.Retrieve(Drawing.DrawingManager.Instance.Document, so.ObjectId, False)
                        If w Is Nothing Then Throw New System.Exception("Az elem nem szerkeszthető!")
                        t = w.GetType
                        WrapperCache.Instance.EndCache(doc)
                    Catch ex As System.Exception
                        WrapperCache.Instance.AbortCache(doc)
                        Throw
                    End Try
                    ' Subclasses are accepted too, so a class derived from Room opens EditRoom.
                    ' Any other wrapper type raises the not-editable error.
                    If t Is GetType(Room) Or t.IsSubclassOf(GetType(Room)) Then
                        Drawing.DrawingManager.Instance.EditRoom(so.ObjectId)
                    ElseIf t Is GetType(FloorHeating) Or t.IsSubclassOf(GetType(FloorHeating)) Then
                        Drawing.DrawingManager.Instance.EditFloorHeating(so.ObjectId)
                    ElseIf t Is GetType(FloorHeatingManifold) Or t.IsSubclassOf(GetType(FloorHeatingManifold)) Then
                        Drawing.DrawingManager.Instance.EditFloorHeatingManifoldCollector(so.ObjectId)
                    ElseIf t Is GetType(Roof) Or t.IsSubclassOf(GetType(Roof)) Then
                        Drawing.DrawingManager.Instance.EditRoof(so.ObjectId)
                    Else
                        Throw New System.Exception("Az elem nem szerkeszthető!")
                    End If
                Next
            Catch ex As System.Exception
                ' Every failure, including a cancelled selection, ends here as one OK-only
                ' message.
                ErrorHandler.Instance.ErrorMessage(ex, MsgBoxStyle.OkOnly)
            End Try
        End Sub

    End Class


    ' *************** CLASSWORKS ******************************************
    Public licencer As Licence.Licencing.Licence
    ''' <summary>
    ''' Set after the first successful licence check and never reset, so later hcad_ commands skip
    ''' the check.
    ''' </summary>
    Private licenceValid As Boolean = False

    ''' <summary>
    ''' Shared and Nothing until ShowExtendedProperties first runs, which is why the selection
    ''' handlers test them.
    ''' </summary>
    Private Shared pSet As PaletteSet
    Private Shared pPalette As WrapperUserControl

    Private mDocumentHandlers As Dictionary(Of Autodesk.AutoCAD.ApplicationServices.Document, DocumentModificationHandler) = _
        New Dictionary(Of Autodesk.AutoCAD.ApplicationServices.Document, DocumentModificationHandler)()
    Private mInitialized As Boolean = False

    Public Function CheckCurrentSave() As Boolean
        ' DBMOD is nonzero when the drawing has unsaved changes. For example, DBMOD 1 converts to
        ' True, shows the warning and returns False, while DBMOD 0 returns True.
        If Convert.ToInt16(Application.GetSystemVariable("DBMOD")) Then
            MsgBox("A dokumentum nincs lementve! A folytatáshoz mentse a dokumentumot.", MsgBoxStyle.Exclamation)
            Return False
        Else
            Return True
        End If
    End Function

    Public Sub InitializeDocumentManager()
        If Not mInitialized Then
            Try
                ' The flag is set before any work, so a call made after a failed attempt does not
                ' retry.
                mInitialized = True

                ExtendedPropertiesContectMenu.Attach()

                AddHandler Application.DocumentManager.DocumentCreated, AddressOf OnDocumentCreated
                AddHandler Application.DocumentManager.DocumentToBeDestroyed, AddressOf OnDocumentToBeDestroyed
                AddHandler Application.DocumentManager.DocumentLockModeChanged, AddressOf OnDocumentLockModeChanged


                ' DocumentCreated reports only documents opened later, so the document already
                ' active is hooked here.
                If Not Application.DocumentManager.MdiActiveDocument Is Nothing Then
                    Me.AddHandlers(Application.DocumentManager.MdiActiveDocument)
                End If

                Database.DatabaseManager.Instance.Deserialize()

            Catch ex As Autodesk.AutoCAD.Runtime.Exception
                ErrorHandler.Instance.ErrorMessage(ex, MsgBoxStyle.OkOnly)
            End Try
        End If
    End Sub

    Public Sub FinalizeDocumentManager()
        If mInitialized Then
            Try
                mInitialized = False

                Database.DatabaseManager.Instance.SerializeUserTables()
                ExtendedPropertiesContectMenu.Detach()


                RemoveHandler Application.DocumentManager.DocumentCreated, AddressOf OnDocumentCreated
                RemoveHandler Application.DocumentManager.DocumentToBeDestroyed, AddressOf OnDocumentToBeDestroyed
                RemoveHandler Application.DocumentManager.DocumentLockModeChanged, AddressOf OnDocumentLockModeChanged

                ' The keys are copied into a list because RemoveHandlers deletes entries from
                ' mDocumentHandlers, and changing a dictionary while enumerating it throws.
                For Each openDoc As Autodesk.AutoCAD.ApplicationServices.Document In _
                  New List(Of Autodesk.AutoCAD.ApplicationServices.Document)(mDocumentHandlers.Keys)
                    RemoveHandlers(openDoc)
                Next

            Catch ex As Autodesk.AutoCAD.Runtime.Exception
                ErrorHandler.Instance.ErrorMessage(ex, MsgBoxStyle.OkOnly)
            End Try
        End If
    End Sub

    Private Sub OnDocumentToBeDestroyed(sender As Object, e As DocumentCollectionEventArgs)
        ' The palette is emptied because its contents may belong to the closing document.
        If Not pPalette Is Nothing Then
            pPalette.ClearObjects()
        End If
        RemoveHandlers(e.Document)
    End Sub

    Private Sub OnDocumentLockModeChanged(sender As Object, e As DocumentLockModeChangedEventArgs)

        ' Only command names longer than five characters whose first five characters, lowercased,
        ' equal hcad_ are checked. For example, HCAD_ROOM qualifies, but hcad_ alone does not.
        If Not licenceValid _
           AndAlso e.GlobalCommandName.Length > 5 _
           AndAlso e.GlobalCommandName.Substring(0, 5).ToLower.Equals("hcad_") Then
            Try
                licencer.Check()
                licenceValid = True
            Catch ex As System.Exception
                Application.ShowAlertDialog(My.Resources.Resource.InvalidLicence)
                e.Veto()
            End Try
        End If
    End Sub

    Private Sub OnDocumentCreated(sender As Object, e As DocumentCollectionEventArgs)
        ' Clearing the palette stops it from showing objects of the previously active document.
        If Not pPalette Is Nothing Then
            pPalette.ClearObjects()
        End If
        AddHandlers(e.Document)
    End Sub

    Private Sub OnDocumentClosing(ByVal sender As Object, ByVal e As DocumentBeginCloseEventArgs)

    End Sub

    Private Sub OnTrayItemBubbleWindowClosed(sender As Object, e As TrayItemBubbleWindowClosedEventArgs)
        Dim tibw As TrayItemBubbleWindow = TryCast(sender, TrayItemBubbleWindow)
        If Not tibw Is Nothing Then
            Try
                ' Only a hyperlink click opens the licence form, and errors from it are swallowed
                ' so that closing the bubble never raises.
                If e.CloseReason = TrayItemBubbleWindowCloseReason.HyperlinkClicked Then
                    licencer.ShowForm()
                End If
            Catch
            End Try
        End If
    End Sub

    Private Sub OnTrayItemMouseDown(sender As Object, e As StatusBarMouseDownEventArgs)
        Dim i As TrayItem = TryCast(sender, TrayItem)
        If Not i Is Nothing Then
            ' Open bubbles are closed first, so each click shows a single, freshly built window.
            i.CloseBubbleWindows()
            Dim tibw As TrayItemBubbleWindow = CreateBubbleWindow()
            i.ShowBubbleWindow(tibw)
        End If
    End Sub

    Private Function CreateBubbleWindow() As TrayItemBubbleWindow
        Dim tibw As TrayItemBubbleWindow = New TrayItemBubbleWindow()
        tibw.Title = "PlanPipe alkalmazás"
        tibw.Text = "© ObleRix Kft 2008 - 2016" & vbCrLf & "www.oblerix.hu"
        Try
            tibw.HyperText = "Click here to show licence details!"
        Catch ex As System.Exception
            MsgBox(ex.Message, MsgBoxStyle.Exclamation)
            Throw
        End Try
        AddHandler tibw.Closed, AddressOf OnTrayItemBubbleWindowClosed
        Return tibw
    End Function

    Private Sub AddHandlers(ByVal doc As Autodesk.AutoCAD.ApplicationServices.Document)
        ' Dictionary.Add throws for a document already present, so a document must be unhooked
        ' before it is hooked again.
        mDocumentHandlers.Add(doc, New DocumentModificationHandler(doc))
        AddHandler doc.Editor.SelectionAdded, AddressOf OnSelectionAdded
        AddHandler doc.Editor.SelectionRemoved, AddressOf OnSelectionRemoved
    End Sub

    ''' <summary>
    ''' Can be called for a document that was never hooked, because a missing key is checked or
    ''' simply not removed.
    ''' </summary>
    Private Sub RemoveHandlers(ByVal doc As Autodesk.AutoCAD.ApplicationServices.Document)
        RemoveHandler doc.Editor.SelectionAdded, AddressOf OnSelectionAdded
        RemoveHandler doc.Editor.SelectionRemoved, AddressOf OnSelectionRemoved
        Try
            ' Finish unsubscribes the erase handler before the entry is dropped. Runtime errors
            ' from either step are ignored so that unhooking finishes.
            If mDocumentHandlers.ContainsKey(doc) Then mDocumentHandlers.Item(doc).Finish()
        Catch ex As Autodesk.AutoCAD.Runtime.Exception
        End Try
        Try
            mDocumentHandlers.Remove(doc)
        Catch ex As Autodesk.AutoCAD.Runtime.Exception
        End Try
    End Sub

    Public Sub ShowExtendedProperties(Optional doc As Autodesk.AutoCAD.ApplicationServices.Document = Nothing, Optional psr As PromptSelectionResult = Nothing)
        If pSet Is Nothing Then
            ' pSet is shared, so the set and its new GUID are created once, and later calls reuse
            ' them.
            pSet = New PaletteSet("LORDEVEX_EXTENDEDPROPS", Guid.NewGuid)
            pSet.Style = PaletteSetStyles.ShowPropertiesMenu Or _
                                PaletteSetStyles.ShowAutoHideButton Or _
                                PaletteSetStyles.ShowCloseButton Or _
                                PaletteSetStyles.NameEditable Or _
                                PaletteSetStyles.UsePaletteNameAsTitleForSingle

            pSet.MinimumSize = New Size(100, 200)
            pPalette = New WrapperUserControl
            pSet.Add("PlanPipe tulajdonságok", pPalette)
        End If
        pSet.Visible = True
        pSet.KeepFocus = True
        ' Without a document and an OK selection, the call only shows the palette. Otherwise it
        ' replaces the palette contents and makes the editor's pickfirst set match them.
        If Not doc Is Nothing AndAlso psr IsNot Nothing AndAlso psr.Status = PromptStatus.OK Then
            pPalette.ClearObjects()
            pPalette.UpdateSelection(psr.Value)
            doc.Editor.SetImpliedSelection(psr.Value.GetObjectIds)
        End If
    End Sub

    Private Sub OnSelectionAdded(sender As Object, e As SelectionAddedEventArgs)
        ' Selection changes are ignored until the palette exists and while it is hidden.
        If pPalette Is Nothing Or pSet Is Nothing Then Return
        If Not pSet.Visible Then Return
        pPalette.UpdateSelection(e.AddedObjects)
    End Sub

    Private Sub OnSelectionRemoved(sender As Object, e As SelectionRemovedEventArgs)
        If pPalette Is Nothing Or pSet Is Nothing Then Return
        If Not pSet.Visible Then Return
        ' Any removal clears the whole palette rather than only the deselected objects.
        pPalette.ClearObjects()
    End Sub


    Public Shared Sub Close()
        ' Reads m_Instance rather than Instance, so closing never creates the singleton.
        If Not m_Instance Is Nothing Then m_Instance.CloseInstance()
    End Sub

    Private Sub CloseInstance()
    End Sub


    ' **************************************************************************
    ' Global objects

    Private Shared m_Instance As DocumentManager = Nothing

    Public Shared ReadOnly Property Instance As DocumentManager
        Get
            If m_Instance Is Nothing Then
                m_Instance = New DocumentManager
            End If
            Return m_Instance
        End Get
    End Property

    Private Sub New()
        ' The licence object is fetched once here and reused for every check and for the licence
        ' form.
        licencer = WeltaVexLicence.getLicence()
    End Sub

End Class
End Namespace
