' Shared helpers that find or create entries in nested Hashtables and Dictionaries, so callers can
' accumulate counts and lengths under composite keys. A separate helper strips accents from
' uppercase Hungarian vowels in type identifiers. Option Compare Text makes the string comparisons
' in this file case-insensitive.
Option Compare Text

Imports System.Collections.Generic

Public Class ListOfResources_UtilityFunc

    ''' <summary>
    ''' Walks two or three levels, creating each missing level, and returns the innermost table. For
    ''' example, ("F", "20", Nothing) returns ht0("F")("20"). An existing value under a key must
    ''' already be a Hashtable, or the implicit cast fails.
    ''' </summary>
    Public Shared Function checkAndCreateHashtable(ByVal ht0 As Hashtable, ByVal key0 As String, ByVal key1 As String, Optional ByVal key2 As String = Nothing) As Hashtable
        '3 szintu hash struktura attekintese, letrehozasa
        Dim ht1 As Hashtable
        If Not ht0.ContainsKey(key0) Then
            ht1 = New Hashtable
            ht0.Add(key0, ht1)
        Else
            ht1 = ht0(key0)
        End If
        Dim ht2 As Hashtable
        If Not ht1.ContainsKey(key1) Then
            ht2 = New Hashtable
            ht1.Add(key1, ht2)
        Else
            ht2 = ht1(key1)
        End If
        If key2 Is Nothing Then Return ht2
        Dim ht3 As Hashtable
        If Not ht2.ContainsKey(key2) Then
            ht3 = New Hashtable
            ht2.Add(key2, ht3)
        Else
            ht3 = ht2(key2)
        End If
        Return ht3
    End Function

    ''' <summary>
    ''' Counts occurrences per (f, d) pair, starting each count at zero; two calls with (3, "x")
    ''' leave dict(3)("x") = 2.
    ''' </summary>
    Shared Sub dictionary_init_and_add(dict As Dictionary(Of Integer, Dictionary(Of String, Integer)), f As Integer, d As String)
        If Not dict.ContainsKey(f) Then dict.Add(f, New Dictionary(Of String, Integer))
        If Not dict(f).ContainsKey(d) Then dict(f).Add(d, 0)
        dict(f)(d) += 1
    End Sub

    ''' <summary>
    ''' Only guarantees that dict(f)(d) exists, starting at 0.0; callers add the lengths themselves.
    ''' </summary>
    Shared Sub pipelength_dictionary_init(dict As Dictionary(Of String, Dictionary(Of String, Double)), f As String, d As String)

        If Not dict.ContainsKey(f) Then dict.Add(f, New Dictionary(Of String, Double))
        If Not dict(f).ContainsKey(d) Then dict(f).Add(d, 0.0)

    End Sub


    Public Shared Function ModifyTypeIDByLang(strOriginTypeID As String) As String
        Dim strTypeID As String = strOriginTypeID

        If "ENU" <> "HUN" Then
            Dim allAccVarDictRep As New Dictionary(Of String, String)
            allAccVarDictRep.Add("Á", "A")
            allAccVarDictRep.Add("É", "E")
            allAccVarDictRep.Add("Í", "I")
            allAccVarDictRep.Add("Ó", "O")
            allAccVarDictRep.Add("Ö", "O")
            allAccVarDictRep.Add("Ú", "U")
            allAccVarDictRep.Add("Ü", "U")
            allAccVarDictRep.Add("Ű", "U")
            For Each kvp As KeyValuePair(Of String, String) In allAccVarDictRep
                ' vbTextCompare also matches lowercase letters, but the replacement is always
                ' uppercase, so "Ütés" becomes "UtEs". Ő and ő are not listed and stay unchanged.
                strTypeID = Replace(strTypeID, kvp.Key, kvp.Value,,, vbTextCompare)
            Next

        End If

        Return strTypeID
    End Function

End Class
