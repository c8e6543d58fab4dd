' Builds new, open DataSets from existing ones by matching a reference field's value against a key
' field in a second set. Join produces one row per base record, holding the chosen base columns
' plus the columns of the first matching record in the other set, or Nothing when none matches.
' LookupDataSet produces one key/value row per base record and falls back to the base value itself
' when no lookup row matches. Both read the source sets' RecordBuffers lists directly and fill the
' result through Insert, Field.Value and Post. Text comparison mode applies to the string
' comparisons in this file, such as the "*" test.
Option Compare Text

Imports WeltaVex.Database

Namespace Database
    Public Module DatabaseSupport
        Public Function Join(ByVal baseds As DataSetBase, ByVal fieldName As String, ByVal baseFields() As String, _
                                    ByVal joinds As DataSetBase, ByVal keyFieldName As String, ByVal joinFields() As String, _
                                    Optional ByVal baseFieldNames() As String = Nothing, Optional ByVal joinFieldNames() As String = Nothing) As DataSet
            'Csak létező adathalmazzal lehet kezdeni műveletet
            If baseds Is Nothing Then Throw New EDataSetIsNothing
            'Meg kell találni a hivatkozási mezőt
            Dim refField As Field = baseds.Fields.FieldByName(fieldName)
            If refField Is Nothing Then refField = baseds.Fields.FieldByNameLang(fieldName)
            If refField Is Nothing Then Throw New EFieldNotFoundInDataSet(fieldName)
            'A hivatkozási adathalmaznak létezni kell
            If joinds Is Nothing Then Throw New EDataSetIsNothing
            'Meg kell találni a kulcs mezőt is
            Dim keyField As Field = joinds.Fields.FieldByName(keyFieldName)
            ' The key field is found by exact name only. The type test that follows requires the
            ' very same Type object, because matching later uses Equals on boxed values, and an
            ' Integer 5 never equals a Long 5.
            If keyField Is Nothing Then Throw New EFieldNotFoundInDataSet(keyFieldName)
            'A mezők típusának egyeznie kell
            If refField.DataType IsNot keyField.DataType Then Throw New EFieldTypeAndKeyFieldTypeIsNotEqual(fieldName, keyFieldName)
            ' Result column names default to the source names. When names are given, they pair
            ' with the source lists by index.
            If baseFieldNames Is Nothing Then baseFieldNames = baseFields
            If joinFieldNames Is Nothing Then joinFieldNames = joinFields
            'Létrehozzuk az eredmény adathalmaz szerkezetét
            Dim resultDS As New DataSet
            Dim resultDef As FieldSet = TryCast(resultDS.Fields, FieldSet)
            If resultDef IsNot Nothing Then
                ' A single "*" copies every base field under its own name and ignores
                ' baseFieldNames.
                If baseFields.Length = 1 AndAlso baseFields(0) = "*" Then
                    For i As Integer = 0 To baseds.Fields.FieldCount - 1
                        Dim jf As Field = baseds.Fields.Field(i)
                        resultDef.Add(jf.Name, jf.DataType)
                    Next
                Else
                    For i As Integer = 0 To baseFields.Length - 1
                        Dim bf As Field = baseds.Fields.FieldByName(baseFields(i))
                        If bf Is Nothing Then bf = baseds.Fields.FieldByNameLang(baseFields(i))
                        If bf Is Nothing Then Throw New EFieldNotFoundInDataSet(baseFields(i))
                        resultDef.Add(baseFieldNames(i), bf.DataType)
                    Next
                End If
                ' Join fields are looked up by exact name only, without the language fallback used
                ' for base fields.
                For j As Integer = 0 To joinFields.Length - 1
                    Dim f As Field = joinds.Fields.FieldByName(joinFields(j))
                    If f Is Nothing Then Throw New EFieldNotFoundInDataSet(joinFields(j))
                    resultDef.Add(joinFieldNames(j), f.DataType)
                Next
            End If
            'Feltöltjük az eredmény adathalmazt.
            resultDS.Open()
            ' Runs over all base buffers whatever the base cursor or state. The result has exactly
            ' one row per base record, in base order.
            For Each baseRec As RecordBuffer In baseds.RecordBuffers
                Dim joinFind As Boolean = False
                resultDS.Insert()
                If baseFields.Length = 1 AndAlso baseFields(0) = "*" Then
                    For i As Integer = 0 To baseds.Fields.FieldCount - 1
                        Dim bf As Field = baseds.Fields.Field(i)
                        resultDS.Fields.FieldByName(bf.Name).Value = baseRec.Item(bf.Name)
                    Next
                Else
                    For i As Integer = 0 To baseFields.Length - 1
                        resultDS.Fields.FieldByName(baseFieldNames(i)).Value = baseRec.Item(baseFields(i))
                    Next
                End If
                For Each joinRec As RecordBuffer In joinds.RecordBuffers
                    ' The first join record whose key Equals the base reference value wins, and
                    ' the scan stops. If two join rows have key 7, a base row with 7 gets only the
                    ' first one's columns.
                    joinFind = joinRec.Item(keyFieldName).Equals(baseRec.Item(fieldName))
                    If joinFind Then
                        For j As Integer = 0 To joinFields.Length - 1
                            resultDS.Fields.FieldByName(joinFieldNames(j)).Value = joinRec.Item(joinFields(j))
                        Next
                        Exit For
                    End If
                Next
                ' An unmatched base row gets Nothing in every join column. Post accepts this
                ' because fields added by Add are not Required.
                If Not joinFind Then
                    For j As Integer = 0 To joinFields.Length - 1
                        resultDS.Fields.FieldByName(joinFieldNames(j)).Value = Nothing
                    Next
                End If
                resultDS.Post()
            Next
            ' The returned set is open in Browse, with the cursor on the last row, or on -1 when
            ' the base was empty.
            Return (resultDS)
        End Function

        Public Function LookupDataSet(ByVal baseDS As DataSetBase, ByVal fieldName As String, _
                                    ByVal lookUpTable As DataSetBase, Optional ByVal keyFieldName As String = "id", Optional ByVal valueFieldName As String = "name") As DataSet
            'Meg kell találni a hivatkozási mezőt
            Dim refField As Field = baseDS.Fields.FieldByName(fieldName)
            If refField Is Nothing Then refField = baseDS.Fields.FieldByNameLang(fieldName)
            If refField Is Nothing Then Throw New EFieldNotFoundInDataSet(fieldName)
            'A hivatkozási adathalmaznak létezni kell
            If lookUpTable Is Nothing Then Throw New EDataSetIsNothing
            'Meg kell találni a kulcs mezőt is
            Dim keyField As Field = lookUpTable.Fields.FieldByName(keyFieldName)
            If keyField Is Nothing Then Throw New EFieldNotFoundInDataSet(keyFieldName)
            'A mezők típusának egyeznie kell
            If refField.DataType IsNot keyField.DataType Then Throw New EFieldTypeAndKeyFieldTypeIsNotEqual(fieldName, keyFieldName)
            'Meg kell találni az érték mezőt
            Dim valField As Field = lookUpTable.Fields.FieldByNameLang(valueFieldName)
            ' The language variant is tried first, so "name" picks "nameHUN" when it exists.
            If valField Is Nothing Then
                valField = lookUpTable.Fields.FieldByName(valueFieldName)
                If valField Is Nothing Then Throw New EFieldNotFoundInDataSet(valueFieldName)
            End If
            ' From here on, valueFieldName is the actual field name, so the result's value column
            ' may be named "nameHUN".
            If valField IsNot Nothing Then valueFieldName = valField.Name
            'Létrehozzuk az eredmény adathalmaz szerkezetét
            Dim resultDS As New DataSet
            Dim resultDef As FieldSet = TryCast(resultDS.Fields, FieldSet)
            If resultDef IsNot Nothing Then
                ' The result has exactly two columns, key and value, typed as in the lookup set.
                resultDef.Add(keyFieldName, keyField.DataType)
                resultDef.Add(valueFieldName, valField.DataType)
            End If
            resultDS.Open()
            For Each baserec As RecordBuffer In baseDS.RecordBuffers
                Dim joinKey As Boolean = False
                For Each lookUpRec As RecordBuffer In lookUpTable.RecordBuffers
                    ' Matching works as in Join: the first lookup row whose key Equals the base
                    ' value wins.
                    joinKey = lookUpRec.Item(keyFieldName).Equals(baserec.Item(fieldName))
                    If joinKey Then
                        resultDS.Insert()
                        resultDS.Fields.FieldByName(keyFieldName).Value = lookUpRec.Item(keyFieldName)
                        resultDS.Fields.FieldByNameLang(valueFieldName).Value = lookUpRec(valueFieldName)
                        resultDS.Post()
                        Exit For
                    End If
                Next
                ' An unmatched base value still gives a row. The key column holds the base value,
                ' and the value column copies it when the types agree, takes its ToString when the
                ' value field is a String, and stays Nothing otherwise. For example, base value 9
                ' with no lookup row and a String name field gives (9, "9").
                If Not joinKey Then
                    resultDS.Insert()
                    resultDS.Fields.FieldByName(keyFieldName).Value = baserec.Item(fieldName)
                    If refField.DataType Is valField.DataType Then
                        resultDS.Fields.FieldByName(valueFieldName).Value = baserec(fieldName)
                    ElseIf valField.DataType Is GetType(System.String) Then
                        resultDS.Fields.FieldByName(valueFieldName).Value = baserec(fieldName).ToString()
                    End If
                    resultDS.Post()
                End If
            Next
            ' There is one row per base record, so repeated references give repeated rows.
            Return (resultDS)
        End Function

    End Module

End Namespace
