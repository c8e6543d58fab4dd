Option Compare Text

''' <summary>
''' The table every schedule and material list fills for QueryListForm: titled columns and rows of
''' cells. A row is plain or bold; a sub row belongs to a branch (its key) and is shown only while
''' that branch is open. Flags mark the cells of a row that need attention.
''' </summary>
Public Class QueryTable

    Public Class Row
        Public Cells As String()
        Public Bold As Boolean
        Public Flags As IList
        Public Key As String
        Public IsSubRow As Boolean
    End Class

    Public Titles As List(Of TitleElement)
    Public ReadOnly Rows As New List(Of Row)
    Public OpenBranch As String = ""

    Private Sub Add(ByVal cells As Object, ByVal bold As Boolean, ByVal flags As Object, ByVal key As Object, ByVal isSubRow As Boolean)
        Dim r As New Row
        If cells Is Nothing OrElse TypeOf cells Is String Then
            r.Cells = New String() {CStr(cells)}
        Else
            r.Cells = (From c As Object In CType(cells, IEnumerable) Select If(c Is Nothing, "", c.ToString())).ToArray()
        End If
        r.Bold = bold
        r.Flags = TryCast(flags, IList)
        r.Key = If(key Is Nothing, Nothing, key.ToString())
        r.IsSubRow = isSubRow
        Rows.Add(r)
    End Sub

    Public Sub AddRow(ByVal cells As Object, Optional ByVal flags As Object = Nothing, Optional ByVal key As Object = Nothing)
        Add(cells, False, flags, key, False)
    End Sub

    Public Sub AddBoldRow(ByVal cells As Object, Optional ByVal flags As Object = Nothing, Optional ByVal key As Object = Nothing)
        Add(cells, True, flags, key, False)
    End Sub

    Public Sub AddSubRow(ByVal cells As Object, ByVal branch As String, ByVal flags As Object)
        Add(cells, False, flags, branch, True)
    End Sub

    Public Sub AddBoldSubRow(ByVal cells As Object, ByVal branch As String, ByVal flags As Object)
        Add(cells, True, flags, branch, True)
    End Sub

    Public Sub BlankRow()
        Add(New String() {}, False, Nothing, Nothing, False)
    End Sub

    ''' <summary>
    ''' Opens the branch whose sub rows are shown; an empty key closes every branch.
    ''' </summary>
    Public Sub BranchOpen(ByVal branch As String)
        OpenBranch = If(branch, "")
    End Sub

    ''' <summary>
    ''' The rows as shown: every row but the sub rows of branches that are not open.
    ''' </summary>
    Public Function VisibleRows() As List(Of Row)
        Return Rows.Where(Function(r) Not r.IsSubRow OrElse r.Key = OpenBranch).ToList()
    End Function
End Class

''' <summary>
''' A column of a QueryTable: its caption and width in pixels.
''' </summary>
Public Class TitleElement
    Public Caption As String
    Public Width As Integer

    Public Sub New(ByVal caption As String, ByVal width As Integer)
        Me.Caption = caption
        Me.Width = width
    End Sub
End Class
