' Keeps the connection points of pipe-network objects and the links between them, where each link
' is stored on both sides as the neighbour owner's handle plus the index of the neighbour's
' connection. PipeSystem owns an ordered list of PipeSystemConnection items, filled through
' AddItem either by AddConnection or by the stored-value loader via IListBackDoorUpdateable. On
' modification the object drops all its links, and TryReconnect relinks free connections that lie
' at the same point and pass CanConnect, which combines freeness, size, connection-type and system
' checks. Correct repairs links whose partner no longer points back, and Erase disconnects before
' erasing so neighbours are released.
Option Compare Text
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports WeltaVex.Drawing

Namespace Objects

    Public MustInherit Class PipeSystem
        Inherits Wrapper
        Implements IListBackDoorUpdateable
        ''' <summary>
        ''' Mirrors the stored "Family" value and is written only through SetValue.
        ''' </summary>
        Protected m_Family As Integer

        ''' <summary>
        ''' A connection's Index is expected to equal its position in this list, because
        ''' Connection(idx) reads by position while links and Connections address items by Index.
        ''' </summary>
        Protected m_Connections As New List(Of PipeSystemConnection)
        Public Sub New()
        End Sub

        Public Sub New(ByVal h As Autodesk.AutoCAD.DatabaseServices.Handle)
            MyBase.New(h)
        End Sub

        <WrapperProperty(Category:="Kereskedelmi adatok", Name:="Típuscsalád", Description:="Elem Családja", Domain:="Family")> _
        Public ReadOnly Property Family() As Integer
            Get
                Return m_Family
            End Get
        End Property

        Public ReadOnly Property ConnectionCount() As Integer
            Get
                Return m_Connections.Count
            End Get
        End Property

        <WrapperObjectList("ConnectionCount")> _
        Default Public ReadOnly Property Connection(ByVal idx As Integer) As PipeSystemConnection
            Get
                Return m_Connections.Item(idx)
            End Get
        End Property

        <WrapperProperty(Category:="Kapcsolatok", Name:="Kapcsolatok", Description:="Kapcsolódó elemek", Store:=False)> _
        Public ReadOnly Property Connections() As String()
            Get
                ' The array has one slot per connection, and each description goes to the slot
                ' named by the connection's Index; an empty list gives an empty array.
                Dim ret(m_Connections.Count - 1) As String
                For Each Connection As PipeSystemConnection In m_Connections
                    ret(Connection.Index) = Connection.GetDescription
                    If Connection.isConnected Then
                        ret(Connection.Index) += ", használatban"
                    End If
                Next
                Return ret
            End Get
        End Property

        ''' <summary>
        ''' Cached result of the PrePipe lookup, filled through SetValue or on the first read.
        ''' </summary>
        Protected m_PrePipe As Pipe = Nothing
        ''' <summary>
        ''' Index of the connection to follow when looking for the preceding pipe; -1 turns the
        ''' lookup off.
        ''' </summary>
        Protected m_FirstElementConnDirection As Integer = -1
        <WrapperProperty(Visible:=False)> _
        Public ReadOnly Property PrePipe As Pipe
            Get
                ' The lookup follows the chosen connection to its neighbour: a Pipe neighbour is
                ' the answer, and any other pipe-system neighbour is asked for its own PrePipe, so
                ' the search walks back along the chain until a pipe is met. A result that stays
                ' Nothing is not cached and is looked up again on the next read.
                If m_PrePipe Is Nothing Then
                    If Not m_FirstElementConnDirection = -1 Then
                        With m_Connections(m_FirstElementConnDirection)
                            Dim w As Wrapper = WrapperCache.Instance.Retrieve(DrawingManager.Instance.Document, .Connected, False)
                            If TypeOf w Is PipeSystem Then
                                Dim OtherSystem As PipeSystem = CType(w, PipeSystem)
                                If TypeOf OtherSystem Is Pipe Then
                                    m_PrePipe = CType(OtherSystem, Pipe)
                                Else
                                    m_PrePipe = OtherSystem.PrePipe
                                End If
                            End If
                        End With
                    End If
                End If
                Return m_PrePipe
            End Get
        End Property

        ''' <summary>
        ''' Returns the live list, so callers that change it change this object's connections.
        ''' </summary>
        Public ReadOnly Property Get_Conns() As List(Of PipeSystemConnection)
            Get
                Return m_Connections
            End Get
        End Property

        Public Overrides Sub Correct(ByVal doc As Autodesk.AutoCAD.ApplicationServices.Document)
            MyBase.Correct(doc)

            ' A link is kept only when it is mutual: the neighbour must still resolve to a
            ' PipeSystem, and its connection at ConnectedIndex must point back to this handle and
            ' to this connection's Index. Otherwise only the local side is cleared and the object
            ' is marked modified.
            For i As Integer = 0 To ConnectionCount - 1
                Dim Connection As PipeSystemConnection = Me(i)
                ' Entries can be Nothing because AddItem stores the result of a TryCast.
                If Connection IsNot Nothing Then
                    If Not Connection.Connected.Value = 0 Then
                        Dim w As PipeSystem = TryCast( _
                            WrapperCache.Instance.Retrieve(doc, Connection.Connected, False), PipeSystem)
                        If w Is Nothing Then
                            Connection.SimplyDisconnect()
                            Modified(doc)
                        Else
                            ' A link whose ConnectedIndex lies outside the neighbour's connection
                            ' list is dropped.
                            If Connection.ConnectedIndex > -1 AndAlso w.ConnectionCount > Connection.ConnectedIndex Then
                                With w.Connection(Connection.ConnectedIndex)
                                    If (CType(.Connected, Handle) <> Handle) OrElse (.ConnectedIndex <> Connection.Index) Then
                                        Connection.SimplyDisconnect()
                                        Modified(doc)
                                    End If
                                End With
                            Else
                                Connection.SimplyDisconnect()
                                Modified(doc)
                            End If
                        End If
                    End If
                End If
            Next

        End Sub

        ''' <summary>
        ''' The new connection gets the current count as its Index, so indexes follow the order of
        ''' adding; it starts as neither an end point nor a public connection.
        ''' </summary>
        Friend Sub AddConnection(ByVal connectivity As Integer, ByVal system As Integer, _
          ByVal diameter As String, ByVal point As Point3d, ByVal vector As Vector3d)
            Dim result As New EquipmentConnection(Me, ConnectionCount)
            result.SetValue("System", system)
            result.SetValue("ConnectionType", connectivity)
            result.SetValue("Diameter", diameter)
            result.SetValue("Point", point)
            result.SetValue("Vector", vector)
            result.SetValue("IsEndPoint", False)
            result.SetValue("IsPublicConnection", False)
            AddItem("Connection", result)
        End Sub

        ''' <summary>
        ''' Each linked connection clears both its own side and the partner's side of the link; with
        ''' ObjectStore, CheckDrawing is also run.
        ''' </summary>
        Public Sub Disconnect(ByVal doc As Autodesk.AutoCAD.ApplicationServices.Document, Optional ByVal ObjectStore As Boolean = False)
            For Each Connection As PipeSystemConnection In m_Connections
                If Connection.isConnected Then
                    Connection.Disconnect(doc)
                    If ObjectStore Then
                        DrawingManager.Instance.CheckDrawing()
                        Dim w As Wrapper = WrapperCache.Instance.Retrieve(DrawingManager.Instance.Document, Connection.Connected, False)
                        If Not w Is Nothing Then
                            w.Modified(doc)
                        End If
                    End If
                End If
            Next
        End Sub

        ''' <summary>
        ''' Links each free connection to the first free connection at the same point that passes
        ''' CanConnect. Exit For stops a connection from being linked twice.
        ''' </summary>
        Public Sub TryReconnect(ByVal doc As Autodesk.AutoCAD.ApplicationServices.Document)
            '**Bekötés
            For Each Connection As PipeSystemConnection In m_Connections
                If Not Connection.isConnected Then
                    For Each conn2 As PipeSystemConnection In DrawingManager.Instance.GetPipeSystemConnectionsAt(Connection.Point)
                        ' A candidate must be free and pass CanConnect with the system check on.
                        If Not conn2.isConnected AndAlso Connection.CanConnect(TryCast(conn2.Owner, PipeSystem), conn2, False, False) Then
                            Connection.Connect(conn2)
                            Me.Modified(doc)
                            ' Connect writes both sides of the link, so both owners are marked
                            ' modified.
                            TryCast(conn2.Owner, PipeSystem).Modified(doc)
                            Exit For
                        End If
                    Next
                End If
            Next
        End Sub

        Public Overrides Sub [Erase](ByVal doc As Autodesk.AutoCAD.ApplicationServices.Document)
            ' Disconnecting first releases every partner before the object itself is erased.
            Disconnect(doc, False)
            MyBase.Erase(doc)
        End Sub

        Public Sub EraseWithoutConnections(ByVal doc As Autodesk.AutoCAD.ApplicationServices.Document)
            ' Setting Connected to 0 beforehand makes every connection look free, so the
            ' Disconnect inside Erase leaves the partners' links untouched.
            For Each w As PipeSystemConnection In m_Connections
                w.SetValue("Connected", 0)
            Next
            [Erase](doc)
        End Sub

        ''' <summary>
        ''' Returns the first connection in list order within 0.5 drawing units of p, or Nothing.
        ''' </summary>
        Public Function GetConnectionAtPoint(ByVal p As Point3d) As PipeSystemConnection
            For Each Connection As PipeSystemConnection In m_Connections
                If Connection.Point.DistanceTo(p) <= 0.5 Then
                    Return Connection
                End If
            Next
            Return Nothing
        End Function

        Public Overrides Sub OnErase(ByVal doc As Autodesk.AutoCAD.ApplicationServices.Document)
            MyBase.OnErase(doc)
            ' After the base handler, the object's own Erase disconnects all partners and erases
            ' it.
            [Erase](doc)
        End Sub

        Public Overrides Sub OnModify(ByVal doc As Autodesk.AutoCAD.ApplicationServices.Document)
            MyBase.OnModify(doc)
            ' After an edit the object drops all links and relinks from its current connection
            ' points, so a moved object loses neighbours it left and gains those it now touches;
            ' the work runs between StartDrawing and EndDrawing.
            DrawingManager.Instance.StartDrawing()
            Disconnect(doc, False)
            TryReconnect(doc)
            DrawingManager.Instance.EndDrawing()
        End Sub

        ''' <summary>
        ''' Stored values are mirrored into the fields after the base class has kept them.
        ''' </summary>
        Public Overrides Sub SetValue(ByVal name As String, ByVal value As Object)
            MyBase.SetValue(name, value)
            If String.Equals(name, "Family") Then
                m_Family = value
            End If

            If String.Equals(name, "PrePipe") Then
                m_PrePipe = value
            End If

            If String.Equals(name, "FirstElementConnDirection") Then
                m_FirstElementConnDirection = value
            End If
        End Sub

        Protected Overridable Sub AddItem(ByVal name As String, _
                                          ByVal item As Object)
            ' Only the "Connection" list is handled and other names are ignored; an item that is
            ' not a PipeSystemConnection is added as Nothing.
            If name.Equals("Connection") Then
                m_Connections.Add(TryCast(item, PipeSystemConnection))
            End If
        End Sub

        ''' <summary>
        ''' The interface members forward to the overridable methods, so subclasses that handle
        ''' other list names are reached through the interface too.
        ''' </summary>
        Private Sub IListBackDoorUpdateable_AddItem(ByVal name As String, ByVal item As Object) Implements _
                    IListBackDoorUpdateable.AddItem
            AddItem(name, item)
        End Sub

        Protected Overridable Sub Clear(ByVal name As String)
            If name.Equals("Connection") Then
                m_Connections.Clear()
            End If
        End Sub

        Private Sub IListBackDoorUpdateable_Clear(ByVal name As String) Implements IListBackDoorUpdateable.Clear
            Clear(name)
        End Sub
    End Class

    ''' <summary>
    ''' One connection point of a pipe-network object, with its position, direction, diameter,
    ''' connection type, accepted systems and sizes, and the link to a partner connection on another
    ''' object.
    ''' </summary>
    Public Class PipeSystemConnection
        Inherits Item

        ''' <summary>
        ''' Handle of the partner's owner; a zero or default handle means the connection is free.
        ''' </summary>
        Private m_Connected As Handle
        ''' <summary>
        ''' Index of the partner connection in its owner's list, set to -1 after disconnecting.
        ''' </summary>
        Private m_ConnectedIndex As Integer
        Private m_AcceptedSystems() As Integer = {}
        Private m_AcceptedSizes() As String = {}
        Private m_ConnectionType As Integer
        Private m_Diameter As String
        Private m_Point As Point3d
        Private m_Vector As Vector3d

        ''' <summary>
        ''' Shared map from a connection type to the types it may join, built once from the database
        ''' tables on first use.
        ''' </summary>
        Private Shared m_ConnectionIds As Dictionary(Of Integer, List(Of Integer)) = Nothing
        ''' <summary>
        ''' The check is directional: t1 must appear in the list of t0, so a pair listed only under
        ''' t1 fails, and an unknown t0 gives False.
        ''' </summary>
        Public Shared Function ConnectionTypeFits(ByVal t0 As Integer, ByVal t1 As Integer) As Boolean
            fillConnectionIds()
            If Not (m_ConnectionIds.ContainsKey(t0) AndAlso m_ConnectionIds.Item(t0).Contains(t1)) Then
                Return False
            End If
            Return True
        End Function

        Public Function CanConnect(ByVal o As PipeSystem, ByVal c As PipeSystemConnection, _
                                   Optional ByVal AlsoConnected As Boolean = False, _
                                   Optional ByVal WithoutSystem As Boolean = False) As Boolean
            ' Each check becomes 0 or 1 and the results are combined with And. A connected
            ' connection passes only when AlsoConnected is set, and sizes pass when the diameters
            ' are equal or either side lists the other's diameter among its accepted sizes.
            Dim freeOk As Integer = If(isConnected And Not AlsoConnected, 0, 1)
            Dim sizeOk As Integer = If(Not Diameter.Equals(c.Diameter) AndAlso _
                                          Not (m_AcceptedSizes.Contains(c.Diameter) OrElse _
                                               c.m_AcceptedSizes.Contains(Diameter)), _
                                          0, 1)
            ' The private overload is chosen here because o is a PipeSystem; it checks this
            ' connection's type against the partner's.
            Dim basicOk As Integer = freeOk And sizeOk And If(ConnectionTypeFits(o, c.ConnectionType), 1, 0)
            ' WithoutSystem skips the system check entirely.
            Dim systemOk As Integer = If(WithoutSystem OrElse SystemFits(o, c), 1, 0)
            Return CBool(basicOk And systemOk)
        End Function

        Public ReadOnly Property DiameterNum() As Double
            Get
                If Me.Diameter Is Nothing Then Return 0
                ' Without an inch mark the text is converted to a number as it stands, so "110"
                ' gives 110.
                If Not Me.Diameter.Contains("""") Then Return Me.Diameter
                ' The characters before the inch mark are read. For example, "2""" gives 25.4 * 2 = 50.8.
                If Not Me.Diameter.Contains("/") Then Return 25.4 * CType(Me.Diameter.Remove(Me.Diameter.IndexOf("""")), Integer)
                ' A fraction is read from single digits at positions 0 and 2, so the text 1/2"
                ' gives 25.4 * 1 / 2 = 12.7; only the first and third characters are used.
                Return 25.4 * (CType(Me.Diameter.Chars(0).ToString, Integer) / CType(Me.Diameter.Chars(2).ToString, Integer))
            End Get
        End Property

        ''' <summary>
        ''' Writes the link on both sides at once without marking either owner modified, which is
        ''' left to callers.
        ''' </summary>
        Public Sub Connect(ByVal aConnection As PipeSystemConnection)
            m_Connected = aConnection.Owner.Handle
            m_ConnectedIndex = aConnection.Index
            aConnection.m_Connected = Owner.Handle
            aConnection.m_ConnectedIndex = Index
        End Sub

        Public ReadOnly Property isConnected() As Boolean
            Get
                ' Both the default handle and a handle with value 0 count as free.
                Return Not ((m_Connected = Nothing) OrElse (m_Connected.Value = 0))
            End Get
        End Property

        ''' <summary>
        ''' After a copy, a partner handle found among the mapped old handles is replaced by its new
        ''' handle; links to objects outside the mapping are kept unchanged.
        ''' </summary>
        Public Sub CorrectHandlesAfterCopy(ByVal doc As Autodesk.AutoCAD.ApplicationServices.Document, ByVal p_id_mappings As Dictionary(Of Handle, Handle))
            If m_Connected <> Nothing Then
                If p_id_mappings.ContainsKey(m_Connected) Then
                    m_Connected = p_id_mappings.Item(m_Connected)
                End If
            End If
        End Sub

        Public Overridable Function GetDescription() As String
            ' The type text is looked up in the "connectivity" domain.
            Return String.Format("{0:G}, {1:G}", _
                                 Me.Diameter, _
                                 FormSupport.GetValueOfDomain("connectivity", Me.ConnectionType, "", ""))
        End Function

        <WrapperProperty()> _
        Public ReadOnly Property Connected() As Handle
            Get
                Return m_Connected
            End Get
        End Property

        <WrapperProperty()> _
        Public ReadOnly Property ConnectedIndex() As Integer
            Get
                Return m_ConnectedIndex
            End Get
        End Property

        <WrapperProperty()> _
        Public Property AcceptedSystems() As String
            Get
                Dim result As String = String.Join(",", Array.ConvertAll(m_AcceptedSystems, _
                    Function(x) x.ToString))
                Return result
            End Get
            Set(ByVal value As String)
                ' The text is a comma-separated list of integers, and Integer.Parse throws on any
                ' entry that is not a number. A list with a single entry is then emptied, so "5"
                ' gives no accepted systems while "5,7" keeps both.
                Me.m_AcceptedSystems = If(Not String.IsNullOrEmpty(value), Array.ConvertAll(value.Split(","c), _
                    Function(x) Integer.Parse(x)), _
                    New Integer() {})
                If m_AcceptedSystems.Count = 1 Then
                    m_AcceptedSystems = New Integer() {}
                End If
            End Set
        End Property


        <WrapperProperty()> _
        Public Property AcceptedSizes() As String
            Get
                Return String.Join(",", Me.m_AcceptedSizes)
            End Get
            Set(ByVal value As String)
                ' The text is split on commas as it stands; an empty or missing text gives no
                ' accepted sizes.
                Me.m_AcceptedSizes = If(Not String.IsNullOrEmpty(value), value.Split(","c), _
                    New String() {})
            End Set
        End Property

        Public ReadOnly Property AcceptedSystemIds As Integer()
            Get
                Return Me.m_AcceptedSystems
            End Get
        End Property

        <WrapperProperty()> _
        Public Property ConnectionType() As Integer
            Get
                Return m_ConnectionType
            End Get
            Set(ByVal value As Integer)
                m_ConnectionType = value
            End Set
        End Property


        <WrapperProperty()> _
        Public Property Diameter() As String
            Get
                Return m_Diameter
            End Get
            Set(ByVal value As String)
                m_Diameter = value
            End Set
        End Property

        <WrapperProperty()> _
        Public Property Point() As Point3d
            Get
                Return m_Point
            End Get
            Set(ByVal value As Point3d)
                m_Point = value
            End Set
        End Property

        <WrapperProperty()> _
        Public Property Vector() As Vector3d
            Get
                Return m_Vector
            End Get
            Set(ByVal value As Vector3d)
                m_Vector = value
            End Set
        End Property

        Public Sub New(ByVal aOwner As Wrapper, ByVal aIndex As Integer)
            MyBase.New(aOwner, aIndex)
        End Sub

        ''' <summary>
        ''' The stored values read back (and the links set by callers): Connected comes as a Handle,
        ''' its value, or the decimal text the cache stores it as.
        ''' </summary>
        Public Overrides Sub SetValue(ByVal name As String, ByVal value As Object)
            MyBase.SetValue(name, value)
            If String.Equals(name, "Connected") Then
                ' A Handle is kept as it is, Nothing becomes the free handle 0, and any other
                ' value is converted with CLng.
                m_Connected = If(TypeOf value Is Handle, CType(value, Handle), New Handle(If(value Is Nothing, 0L, CLng(value))))
            End If
            If String.Equals(name, "ConnectedIndex") Then m_ConnectedIndex = CInt(value)
            ' Goes through the property so the single-entry rule of AcceptedSystems applies to
            ' loaded values as well.
            If String.Equals(name, "AcceptedSystems") Then AcceptedSystems = CStr(value)
            If String.Equals(name, "AcceptedSizes") Then AcceptedSizes = CStr(value)
            If String.Equals(name, "ConnectionType") Then m_ConnectionType = CInt(value)
            If String.Equals(name, "Diameter") Then m_Diameter = CStr(value)
            If String.Equals(name, "Point") Then m_Point = CType(value, Point3d)
            If String.Equals(name, "Vector") Then m_Vector = CType(value, Vector3d)
        End Sub

        Private Shared Sub fillConnectionIds()
            ' Builds the map only once per process; if either table is missing the map stays empty
            ' and every type check then fails.
            If m_ConnectionIds Is Nothing Then
                m_ConnectionIds = New Dictionary(Of Integer, List(Of Integer))
                Dim ct As Database.Table = Database.DatabaseManager.Instance("connectivity")
                Dim cct As Database.Table = Database.DatabaseManager.Instance("connectivity.connid")
                If (Not ct Is Nothing) And Not cct Is Nothing Then
                    Dim idx As Database.Table.Index = cct.GetIndex("rec_no", "rec_no")
                    ct.First()
                    While Not ct.Eof
                        Dim l As New List(Of Integer)
                        ' For each connectivity row, the connid rows whose rec_no equals that
                        ' row's record id are gathered, and their id values become the types it
                        ' may join, keyed by the row's own id. Dictionary.Add raises an exception
                        ' if two connectivity rows share an id.
                        idx.SetFilter(ct.Fields.RecordID)
                        idx.FilterDataSet.First()
                        While Not idx.FilterDataSet.Eof()
                            l.Add(idx.FilterDataSet.Fields.FieldByName("id").Value)
                            idx.FilterDataSet.Next()
                        End While
                        m_ConnectionIds.Add(ct.Fields.FieldByName("id").Value, l)
                        ct.Next()
                    End While
                End If
            End If
        End Sub

        ''' <summary>
        ''' o is not used; only this connection's type and c are compared.
        ''' </summary>
        Private Function ConnectionTypeFits(ByVal o As PipeSystem, ByVal c As Integer) As Boolean
            fillConnectionIds()
            If Not (m_ConnectionIds.ContainsKey(m_ConnectionType) AndAlso _
                    m_ConnectionIds.Item(m_ConnectionType).Contains(c)) Then
                Return False
            End If
            Return True
        End Function


        ''' <summary>
        ''' Each side's system is taken from its owner: equipment and DryWetGroup owners give the
        ''' System of an EquipmentConnection, pipe owners give the pipe's System, fitting or
        ''' coupling owners give the fitting's System, and anything else gives -1. The flags record
        ''' which side is a pipe and which is a fitting.
        ''' </summary>
        Private Function SystemFits(ByVal o As PipeSystem, ByVal c As PipeSystemConnection) As Boolean
            Dim txO As Integer = -1
            Dim fO As Boolean = False
            Dim fP0 As Boolean = False

            If Me.Owner.GetType.IsSubclassOf(GetType(Equipment)) Or Me.Owner.GetType Is GetType(Equipment) Or TypeOf Me.Owner Is DryWetGroup Then
                If Me.GetType Is GetType(EquipmentConnection) Then
                    txO = CType(Me, EquipmentConnection).System
                End If
            ElseIf Me.Owner.GetType.IsSubclassOf(GetType(Pipe)) Or Me.Owner.GetType Is GetType(Pipe) Then
                txO = CType(Me.Owner, Pipe).System
                fP0 = True
            ElseIf Me.Owner.GetType.IsSubclassOf(GetType(Fitting)) OrElse Me.Owner.GetType.IsSubclassOf(GetType(WeltaVex.Objects.Coupling)) Then
                txO = CType(Me.Owner, Fitting).System
                fO = True
            End If

            Dim txP As Integer = -1
            Dim fP As Boolean = False
            Dim fP1 As Boolean = False

            If o.GetType.IsSubclassOf(GetType(Equipment)) Or o.GetType Is GetType(Equipment) Or TypeOf o Is DryWetGroup Then
                If c.GetType Is GetType(EquipmentConnection) Then
                    txP = CType(c, EquipmentConnection).System
                End If
            ElseIf o.GetType.IsSubclassOf(GetType(Pipe)) Or o.GetType Is GetType(Pipe) Then
                txP = CType(o, Pipe).System
                fP1 = True
            ElseIf o.GetType.IsSubclassOf(GetType(Fitting)) OrElse o.GetType.IsSubclassOf(GetType(WeltaVex.Objects.Coupling)) Then
                txP = CType(o, Fitting).System
                fP = True
            End If
            ' Equal systems pass unless both are -1, and a pipe joining a fitting, in either
            ' direction, also passes when the systems are 1 and 4 in either order. Otherwise the
            ' pair passes only if one side's accepted systems contain the other side's system; for
            ' example systems 2 and 3 pass only when this side accepts 3 or the partner accepts 2.
            Dim sameSystem As Integer = If(Not txO = txP OrElse (txO = -1 AndAlso txP = -1), 0, 1)
            Dim crossSystem As Integer = If(((fO And fP1 Or fP0 And fP) AndAlso ((txO = 1 And txP = 4) Or (txO = 4 And txP = 1))), 1, 0)
            If (sameSystem Or crossSystem) = 0 Then
                If Not m_AcceptedSystems.Contains(txP) Then
                    If Not c.m_AcceptedSystems.Contains(txO) Then
                        Return False
                    End If
                End If

            End If
            Return True
        End Function

        Public Sub Disconnect(ByVal doc As Autodesk.AutoCAD.ApplicationServices.Document)
            If Me.isConnected Then
                Dim w As Wrapper = WrapperCache.Instance.Retrieve(doc, Me.Connected, False)
                ' The partner's side is cleared through SetValue so its stored values change too,
                ' and its System is reset to -1 when it has accepted systems; the partner is then
                ' marked modified.
                If Not (w Is Nothing) AndAlso w.GetType.IsSubclassOf(GetType(PipeSystem)) Then
                    Dim x As PipeSystemConnection = CType(w, PipeSystem).Connection(Me.ConnectedIndex)
                    If x.m_AcceptedSystems.Length > 0 Then
                        x.SetValue("System", -1)
                    End If
                    x.SetValue("Connected", Nothing)
                    x.SetValue("ConnectedIndex", -1)
                    w.Modified(doc)
                End If
            End If
            ' The own side is cleared even when the partner can no longer be found.
            m_Connected = Nothing
            m_ConnectedIndex = -1
        End Sub

        ''' <summary>
        ''' Clears only this side while the partner keeps its link; Correct uses it where the
        ''' partner is already missing or points elsewhere.
        ''' </summary>
        Public Sub SimplyDisconnect()
            m_Connected = Nothing
            m_ConnectedIndex = -1
        End Sub

    End Class
End Namespace
