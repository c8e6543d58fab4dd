Option Compare Text

''' <summary>
''' The list window of every schedule and material list: shows a QueryTable and saves it to a file.
''' A modifiable list (the vacuum calculation) can be sent back for recalculation (Retry); clicking
''' a branch row opens that branch, whose key the caller reads back from opentag.
''' </summary>
Public Class QueryListForm

    Public modifiable As Boolean = False
    Public pipes As Hashtable
    Public fittings As Hashtable
    Public opentag As String = ""
    ''' <summary>
    ''' 1 counts each saved list in licenseeventlog.xml, like the projects are counted.
    ''' </summary>
    Public licenseeventlog As Integer = 0

    Private m_Table As QueryTable
    Private m_FileName As String

    Public Sub Initialize(ByVal table As QueryTable, ByVal caption As String, ByVal fileName As String)
        m_Table = table
        m_FileName = fileName
        Text = caption
        RecalcBtn.Visible = modifiable
        table.BranchOpen(opentag)
        ListView.Columns.Clear()
        If table.Titles IsNot Nothing Then
            For Each t As TitleElement In table.Titles
                ListView.Columns.Add(t.Caption, t.Width)
            Next
        End If
        ListView.Items.Clear()
        For Each r As QueryTable.Row In table.VisibleRows()
            Dim item As New ListViewItem(If(r.Cells.Length > 0, r.Cells(0), ""))
            item.UseItemStyleForSubItems = False
            item.Tag = r
            For i As Integer = 1 To r.Cells.Length - 1
                item.SubItems.Add(r.Cells(i))
            Next
            For i As Integer = 0 To item.SubItems.Count - 1
                If r.Bold Then item.SubItems(i).Font = New Font(ListView.Font, FontStyle.Bold)
                If r.Flags IsNot Nothing AndAlso i < r.Flags.Count AndAlso CInt(r.Flags(i)) <> 0 Then item.SubItems(i).ForeColor = Color.Red
            Next
            ListView.Items.Add(item)
        Next
    End Sub

    ''' <summary>
    ''' Saves the table without showing it.
    ''' </summary>
    Public Sub JustSave(ByVal table As QueryTable, ByVal caption As String, ByVal fileName As String)
        m_Table = table
        m_FileName = fileName
        Text = caption
        Save()
    End Sub

    Private Sub Save()
        SaveFileDialog.FileName = m_FileName
        If SaveFileDialog.ShowDialog() <> Windows.Forms.DialogResult.OK Then Exit Sub
        Using w As New IO.StreamWriter(SaveFileDialog.FileName, False, System.Text.Encoding.UTF8)
            If m_Table.Titles IsNot Nothing Then w.WriteLine(String.Join(";", m_Table.Titles.Select(Function(t) t.Caption)))
            For Each r As QueryTable.Row In m_Table.Rows
                w.WriteLine(String.Join(";", r.Cells))
            Next
        End Using
        If licenseeventlog = 1 Then
            DataCollector.AddToXML(My.Application.Info.DirectoryPath & "\licenseeventlog.xml", "Provision", "Lists", "Count", "1")
        End If
    End Sub

    Private Sub SaveBtn_Click(ByVal sender As Object, ByVal e As EventArgs) Handles SaveBtn.Click
        Save()
    End Sub

    Private Sub ListView_DoubleClick(ByVal sender As Object, ByVal e As EventArgs) Handles ListView.DoubleClick
        If Not modifiable OrElse ListView.SelectedItems.Count = 0 Then Exit Sub
        Dim r As QueryTable.Row = CType(ListView.SelectedItems(0).Tag, QueryTable.Row)
        If r.IsSubRow OrElse r.Key Is Nothing Then Exit Sub
        opentag = If(opentag = r.Key, "", r.Key)
        DialogResult = Windows.Forms.DialogResult.Retry
    End Sub
End Class
