' Looks up values in named database tables obtained from DatabaseManager.Instance, and every
' function follows the same pattern: fetch the table, get an index by name and key columns, set a
' filter with the key values, then read fields from the first matching record. A missing table or
' an empty filter result yields an empty string. GetTypeID_Pack_By_Diameter_Family instead walks
' every matching record and appends results to two caller-owned lists. Only GetAttByID catches
' exceptions; the other lookups let them reach the caller.
Option Explicit On
Option Strict On
Imports WeltaVex.Database

Public Class ListOfResources_DatabaseHelpers

    Public Shared Function GetAttByID(id As Integer, tablename As String, att As String) As String
        Try
            Dim tb As Table = DatabaseManager.Instance(tablename)
            If tb IsNot Nothing Then
                ' The filter values are matched positionally against the index's key columns, so
                ' the one-element array pairs id with the "id" column.
                Dim ind As Table.Index = tb.GetIndex("id", New String() {"id"})
                ind.SetFilter(New Object() {id})
                If ind.FilterDataset.RecordCount > 0 Then
                    ind.FilterDataset.First()
                    ' The Return inside the loop ends it on the first record, so only the first
                    ' matching row is ever read.
                    While Not ind.FilterDataset.Eof()
                        ' The column name comes from the caller, so any column of the table can be
                        ' read this way.
                        Dim attval As String = Convert.ToString(ind.FilterDataset.Fields.FieldByName(att).Value)
                        Return attval
                    End While
                Else
                    Return ""
                End If
            End If
            Return ""
        Catch ex As Exception
            ' Any exception, from the table lookup to the field conversion, becomes this fixed
            ' text instead of propagating, so callers receive it as an ordinary value.
            Return "Database Failure"
        End Try
    End Function

    Public Shared Function GetFixingMode(id As Integer) As String
        Dim tb As Table = DatabaseManager.Instance("fixingmode")
        If tb IsNot Nothing Then
            Dim ind As Table.Index = tb.GetIndex("id", New String() {"id"})
            ind.SetFilter(New Object() {id})
            If ind.FilterDataset.RecordCount > 0 Then
                ind.FilterDataset.First()
                While Not ind.FilterDataset.Eof()
                    Dim typeid As String = Convert.ToString(ind.FilterDataset.Fields.FieldByNameLang("name").Value)
                    Return typeid
                End While
            Else
                Return ""
            End If
        End If
        Return ""
    End Function

    Public Shared Function GetFastening(f As Integer) As String
        Dim tb As Table = DatabaseManager.Instance("fastening")
        If tb IsNot Nothing Then
            ' Filters on the family column, not the id, so the result is the typeid of the first
            ' row of that family; the wet fastening row asks for family 0.
            Dim ind As Table.Index = tb.GetIndex("family", New String() {"family"})
            ind.SetFilter(New Object() {f})
            If ind.FilterDataset.RecordCount > 0 Then
                ind.FilterDataset.First()
                While Not ind.FilterDataset.Eof()
                    Dim typeid As String = Convert.ToString(ind.FilterDataset.Fields.FieldByNameLang("typeid").Value)
                    Return typeid
                End While
            Else
                Return ""
            End If
        End If
        Return ""
    End Function

    Public Shared Function GetEuroconus(f As Integer, d As String) As String
        Dim tb As Table = DatabaseManager.Instance("euroconus")
        If tb IsNot Nothing Then
            Dim ind As Table.Index = tb.GetIndex("family_diameter", New String() {"family", "diameter"})
            ' The order {f, d} must match the key columns {"family", "diameter"}; the diameter is
            ' matched as a string.
            ind.SetFilter(New Object() {f, d})
            If ind.FilterDataset.RecordCount > 0 Then
                ind.FilterDataset.First()
                While Not ind.FilterDataset.Eof()
                    Dim typeid As String = Convert.ToString(ind.FilterDataset.Fields.FieldByNameLang("typeid").Value)
                    Return typeid
                End While
            Else
                Return ""
            End If
        End If
        Return ""
    End Function

    ''' <summary>
    ''' Appends to p_typeids and p_lengths in lockstep, so entry i of one list belongs with entry i
    ''' of the other; existing contents are kept.
    ''' </summary>
    Public Shared Sub GetTypeID_Pack_By_Diameter_Family(p_family As Integer, p_diameter As String, ByRef p_typeids As ArrayList, ByRef p_lengths As ArrayList,
                                                        p_FloorheatingPipe As Boolean, Optional p_WallheatingPipe As Boolean = False, Optional p_IsIndustrialFloorPipe As Boolean = False)
        Dim tb As Table = DatabaseManager.Instance("pipetypeids")
        If tb IsNot Nothing Then
            Dim ind As Table.Index = tb.GetIndex("typeids_family_diameter", New String() {"family", "diameter"})
            ind.SetFilter(New Object() {p_family, p_diameter})
            If ind.FilterDataset.RecordCount > 0 Then
                ind.FilterDataset.First()
                While Not ind.FilterDataset.Eof()
                    ' A row is skipped when a requested flag is set but the row's matching column
                    ' is false, so a kept row satisfies every requested flag. For example, with
                    ' the floor and industrial flags both True, a row with isfloorpipe True but
                    ' IsIndustrialFloorPipe False is dropped. Each branch calls Next, which is
                    ' what moves the loop forward.
                    If p_WallheatingPipe AndAlso Not CBool(ind.FilterDataset.Fields.
                                                                   FieldByName("iswallpipe").Value) Then
                        ind.FilterDataset.Next()
                    ElseIf p_FloorheatingPipe AndAlso Not Convert.ToBoolean(ind.FilterDataset.Fields.
                                                                                FieldByName("isfloorpipe").Value) Then
                        ind.FilterDataset.Next()
                    ElseIf p_IsIndustrialFloorPipe AndAlso Not Convert.ToBoolean(ind.FilterDataset.Fields.
                                                                                     FieldByName("IsIndustrialFloorPipe").Value) Then
                        ind.FilterDataset.Next()
                    Else
                        Dim typeid As String = Convert.ToString(ind.FilterDataset.Fields.FieldByName("typeid").Value)
                        p_typeids.Add(typeid)
                        ' u_length is stored as an Int32 alongside the typeid, so a non-numeric
                        ' value throws here.
                        Dim length As Integer = Convert.ToInt32(ind.FilterDataset.Fields.FieldByName("u_length").Value)
                        p_lengths.Add(length)
                        ind.FilterDataset.Next()
                    End If
                End While
            End If
        End If
    End Sub

End Class
