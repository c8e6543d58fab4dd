' Collects fitting counts and per-type data, then writes them into the query table. AddFittingData
' and FittingListManage fill p_fittings (fitting type, then type id, then count) and
' p_fittings_data (type id, then seven data cells). AddFittings writes the heading, runs the
' Slab16 collection, and then makeFittingList writes the ordinary fittings before the combined
' ones. Option Compare Text makes the = and Select Case string comparisons here case-insensitive,
' but dictionary keys still use their default comparer.
Option Compare Text
Option Explicit On
Option Strict On

Public Class ListOfResources_FittingsHelper
    Public Shared Sub WriteFittings(ByRef qt As WeltaVex.QueryTable, p_system As PipeSys, ByRef p_fittings As System.Collections.Generic.Dictionary(Of System.String, System.Collections.Generic.Dictionary(Of System.String, Integer)), ByRef p_fittings_data As System.Collections.Generic.Dictionary(Of System.String, System.Collections.Generic.List(Of System.String)))
        ' Both dictionaries must be non-empty; otherwise only a blank row is written.
        If p_fittings.Count > 0 And p_fittings_data.Count > 0 Then
            qt.BlankRow()
            For Each fittingtype As String In p_fittings.Keys
                Dim fitting As String = ""
                ' Fitting types outside these cases produce an empty bold heading. Under a
                ' RainDrain system, the Coupling heading becomes "Reducer / Coupling".
                Select Case fittingtype
                    Case "Elbow"
                        fitting = "Elbow"
                    Case "Tee"
                        fitting = "Tee"
                    Case "Cross"
                        fitting = "Cross"
                    Case "WallPiece"
                        fitting = "Wallpiece"
                    Case "Plug"
                        fitting = "Plug"
                    Case "Coupling"
                        fitting = "Coupling"
                        If PipeSys.RainDrain = p_system Then
                            fitting = "Reducer / Coupling"
                        End If
                End Select
                qt.AddBoldRow(fitting)

                For Each typeid As String In p_fittings(fittingtype).Keys
                    ' Each typeid counted here needs an entry with at least seven items in
                    ' p_fittings_data, or the lookup throws; AddFittingData only stores lists of
                    ' exactly seven.
                    qt.AddRow(New String() {ListOfResources_UtilityFunc.ModifyTypeIDByLang(typeid), p_fittings_data(typeid)(0), p_fittings_data(typeid)(1), p_fittings_data(typeid)(2), p_fittings_data(typeid)(3), p_fittings_data(typeid)(4), p_fittings_data(typeid)(5), p_fittings_data(typeid)(6), CStr(p_fittings(fittingtype)(typeid))})
                Next
                qt.BlankRow()
            Next
        Else
            qt.BlankRow()
        End If
    End Sub

    ''' <summary>
    '''  Add one fitting by type
    ''' </summary>
    Public Shared Sub AddFittingData(ByRef p_fittings As Generic.Dictionary(Of String, Generic.Dictionary(Of String, Integer)), ByRef p_fittings_data As Generic.Dictionary(Of String, Generic.List(Of String)), _
                                     p_strTypeId As String, p_strFittingType As String, p_nNumbOfFittings As Integer, ByRef p_lstData As List(Of String))
        ' In VB, a Nothing string compares equal to "", so a null type id also exits here.
        If p_strTypeId = "" Or p_lstData Is Nothing Then Exit Sub
        If p_lstData.Count <> 7 Then Exit Sub
        ' Only the first data list stored for a type id is kept; later calls only add to the
        ' count.
        If Not p_fittings_data.ContainsKey(p_strTypeId) Then
            p_fittings_data.Add(p_strTypeId, New Generic.List(Of String))
            For Each item As String In p_lstData
                p_fittings_data(p_strTypeId).Add(item)
            Next
        End If
        ' Adds one count per call, so 3 fittings raise the count by 3; zero or a negative number
        ' still stores the data but adds no count.
        For j As Integer = 1 To p_nNumbOfFittings
            FittingListManage(p_fittings, p_strFittingType, p_strTypeId)
        Next
    End Sub

    Public Shared Sub FittingListManage(ByRef p_fittings As System.Collections.Generic.Dictionary(Of System.String, System.Collections.Generic.Dictionary(Of System.String, Integer)), fittingtype As String, typeid As String)
        ' Creates the nested entries on first use, starting each count at 0 before incrementing.
        If Not p_fittings.ContainsKey(fittingtype) Then p_fittings.Add(fittingtype, New System.Collections.Generic.Dictionary(Of System.String, Integer))
        If Not p_fittings(fittingtype).ContainsKey(typeid) Then p_fittings(fittingtype).Add(typeid, 0)
        p_fittings(fittingtype)(typeid) = p_fittings(fittingtype)(typeid) + 1
    End Sub

    ''' <summary>
    ''' Add the fittings section
    ''' </summary>
    Public Shared Sub AddFittings(ByRef qt As WeltaVex.QueryTable, p_system As PipeSys, ByRef p_fittings As System.Collections.Generic.Dictionary(Of System.String, System.Collections.Generic.Dictionary(Of System.String, Integer)), ByRef p_fittings_data As System.Collections.Generic.Dictionary(Of System.String, System.Collections.Generic.List(Of System.String)), ByRef p_eqfittings As System.Collections.Hashtable, ByRef p_slabpipes As System.Collections.Hashtable, ByRef p_Slab16Elements As Dictionary(Of String, Integer), ByRef p_DryWetGroupList As Generic.List(Of PipeSystemReplacer))
        ' Slab16 rows are collected before makeFittingList, so they appear directly under the
        ' Fittings heading.
        If p_slabpipes.Count > 0 Or p_eqfittings.Count > 0 Or p_fittings.Count > 0 Then
            qt.BlankRow()
            qt.AddBoldRow("Fittings")
            ListOfResources_Slab16.CollectAdditionalFittingsForSlab16(p_Slab16Elements, p_DryWetGroupList, p_slabpipes, qt)
            makeFittingList(qt, p_system, p_eqfittings, p_fittings, p_fittings_data)
        End If
    End Sub

    Public Shared Sub makeFittingList(ByRef qt As WeltaVex.QueryTable, p_system As PipeSys, p_eqfittings As System.Collections.Hashtable, ByRef p_fittings As System.Collections.Generic.Dictionary(Of String, System.Collections.Generic.Dictionary(Of String, Integer)), ByRef p_fittings_data As System.Collections.Generic.Dictionary(Of String, System.Collections.Generic.List(Of System.String)))
        WriteFittings(qt, p_system, p_fittings, p_fittings_data)
        WriteEqFittings(qt, p_eqfittings)
    End Sub

    Public Shared Sub WriteEqFittings(ByRef qt As WeltaVex.QueryTable, p_eqfittings As System.Collections.Hashtable)
        'Writing out the eqfittings array [combined fittings]
        Dim isfirst As Boolean = True
        Dim famiter As IEnumerator
        Dim soil As New SoilCalc
        ' p_eqfittings has three levels of Hashtables above a table of counts. The middle key is
        ' printed as the type id, the inner key is parsed as a family id, and the outer key only
        ' groups entries. Hashtable order is unspecified, so the row order can vary.
        famiter = p_eqfittings.Keys.GetEnumerator()

        While famiter.MoveNext
            ' The "Special fittings" heading is written once, and only if there is at least one
            ' outer entry.
            If isfirst Then
                qt.AddBoldRow("Special fittings")
                isfirst = False
            End If
            Dim eqfittings1 As Hashtable = CType(p_eqfittings.Item(famiter.Current), System.Collections.Hashtable)
            Dim diaiter As IEnumerator = eqfittings1.Keys.GetEnumerator
            While diaiter.MoveNext
                Dim eqfittings2 As Hashtable = DirectCast(eqfittings1.Item(diaiter.Current), Hashtable)
                Dim typeiter As IEnumerator = eqfittings2.Keys.GetEnumerator
                Do While typeiter.MoveNext
                    Dim t As Type = typeiter.Current.GetType
                    Dim unit As Hashtable = DirectCast(eqfittings2.Item(typeiter.Current), Hashtable)
                    ' Integer.Parse throws if the inner key's text is not an integer.
                    Dim familyname As String = SoilCalc.GetFamilyName(Integer.Parse(typeiter.Current.ToString))
                    Dim db As Integer = 0
                    Dim de As DictionaryEntry
                    Dim en As IDictionaryEnumerator = unit.GetEnumerator()
                    ' Sums all counts of the innermost table into one row; for example, values 2
                    ' and 3 give 5.
                    While en.MoveNext()
                        de = DirectCast(en.Current, DictionaryEntry)
                        db += CInt(de.Value)
                    End While
                    qt.AddRow(New String() {ListOfResources_UtilityFunc.ModifyTypeIDByLang(diaiter.Current.ToString), familyname, "", "", "", "", "", "", db.ToString})
                Loop

            End While
        End While
    End Sub

End Class
