Option Compare Text
Option Strict On
Option Explicit On 
Option Infer Off

Namespace Database
''' <summary>
'''     Модуль для работы с пользовательскими настройками.
''' </summary>
Module UserSettings

	Private Const TABLENAME_PREFIX As String = "usersettings_"

	''' <summary>
	'''     Устанавливает настройку пользователя
	''' </summary>
	''' <param name="key">Ключ</param>
	''' <param name="value">Значение</param>
	''' <param name="table">Имя таблицы</param>
	Public Sub [Set](ByVal key As String, ByVal value As Object, ByVal table As String, ByVal group As String)
		Dim t As Table = GetUserTable(table)
		' The group_key index is built on first use and reused on later calls.
		Dim idx As Table.Index = t.GetIndex("group_key", New String() {"group", "key"})

		' A Nothing group follows the null branch, so it matches only records whose group is null.
		idx.SetFilter(New String() {group, key})
		If (idx.FilterDataSet.RecordCount = 0) Then
			' Строки не найдено
			idx.FilterDataSet.Insert()
			Try
				idx.FilterDataSet.Fields.FieldByName("group").Value = group
				idx.FilterDataSet.Fields.FieldByName("key").Value = key
				idx.FilterDataSet.Fields.FieldByName("value").Value = value
				idx.FilterDataSet.Post()
			Catch ex As Exception
				idx.FilterDataSet.Cancel()
				Throw
			End Try
		Else
			' Удаляем лишние записи
			Do While (idx.FilterDataSet.RecordCount > 1)
				idx.FilterDataSet.First()
				idx.FilterDataSet.Delete()
			Loop
			' Перезаписываем
			idx.FilterDataSet.First()
			idx.FilterDataSet.Edit()
			Try
				idx.FilterDataSet.Fields.FieldByName("value").Value = value
				idx.FilterDataSet.Post()
			Catch ex As Exception
				idx.FilterDataSet.Cancel()
				Throw
			End Try
		End If
	End Sub

    ''' <summary>
    '''     Устанавливает настройку пользователя
    ''' </summary>
    ''' <param name="key">Ключ</param>
    ''' <param name="value">Значение</param>
    ''' <param name="table">Имя таблицы</param>
	Public Sub [Set](ByVal key As String, ByVal value As Object, ByVal table As String)
		[Set](key, value, table, Nothing)
	End Sub

	''' <summary>
	'''     Устанавливает настройку пользователя
	''' </summary>
	''' <param name="key">Ключ</param>
	''' <param name="value">Значение</param>
	Public Sub [Set](ByVal key As String, ByVal value As Object)
		[Set](key, value, "")
	End Sub

    ''' <summary>
    '''     Возвращает значение настройки пользователя
    ''' </summary>
    ''' <param name="key">Ключ</param>
    ''' <param name="table">Имя таблицы</param>
    ''' <returns>Значение настройки</returns>
    Public Function [Get](ByVal key As String, ByVal table As String, ByVal group As String) As Object
        Dim t As Table = GetUserTable(table)
        Dim idx As Table.Index = t.GetIndex("group_key", New String() {"group", "key"})

        idx.SetFilter(New String() {group, key})

        If (idx.FilterDataSet.RecordCount > 0) Then
            idx.FilterDataSet.First()
            Return (idx.FilterDataSet.Fields.FieldByName("value").Value)
		End If

		' A missing setting and a stored Nothing both come back as Nothing.
		Return (Nothing)
	End Function

    ''' <summary>
    '''     Возвращает значение настройки пользователя
    ''' </summary>
    ''' <param name="key">Ключ</param>
    ''' <param name="table">Имя таблицы</param>
    ''' <returns>Значение настройки</returns>
    Public Function [Get](ByVal key As String, ByVal table As String) As Object
        Return ([Get](key, table, Nothing))
    End Function

    ''' <summary>
    '''     Возвращает значение настройки пользователя
    ''' </summary>
    ''' <param name="key">Ключ</param>
    ''' <returns>Значение настройки</returns>
	Public Function [Get](ByVal key As String) As Object
		Return ([Get](key, ""))
	End Function

    ''' <summary>
    '''     Удаляет все строки в таблице
    ''' </summary>
    ''' <param name="table">Имя таблицы</param>
	Public Sub [Erase](ByVal table As String, ByVal group As String)
		Dim t As Table = GetUserTable(table)
		Dim idx As Table.Index = t.GetIndex("group", "group")
		idx.SetFilter(group)

		' Relies on every Delete through the view removing a row from it.
		Do While (idx.FilterDataSet.RecordCount > 0)
			idx.FilterDataSet.First()
			idx.FilterDataSet.Delete()
		Loop
	End Sub

	''' <summary>
	'''     Возвращает пользовательскую таблицу
	''' </summary>
	''' <param name="name">Имя таблицы</param>
	''' <returns>Найденная таблица</returns>
	Private Function GetUserTable(ByVal name As String) As Table
		Dim t As Table = DatabaseManager.Instance.UserTable(name)
		' A table is created with the group, key and value columns on first access.
		If (t Is Nothing) Then
			t = DatabaseManager.Instance.AddUserTable(name)
			t.Fields.Add("group", GetType(String))
			t.Fields.Add("key", GetType(String))
			t.Fields.Add("value", GetType(Object))
			t.Open()
		End If
		Return (t)
	End Function

End Module
End Namespace
