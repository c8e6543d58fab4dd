''' <summary>
''' Holds the message texts for the data-access layer as Public Const strings, read as
''' DatabaseLocal.Name without an instance. Entries containing {0:G} or {1:G} are composite formats
''' for String.Format. For example, String.Format(TableNotFound, "Rooms") gives "Table (Rooms) not
''' found in database!".
''' </summary>
Public Class DatabaseLocal
#Region "Error messages"
  Public Const CanNotModifyReadOnlyDataset As String = "Can not modify a readonly dataset!"
  Public Const CanNotModifyReadOnlyField As String = "Can not modify a readonly field!"
  Public Const DataSetCanNotModifying As String = "Dataset is not in insert or edit mode!"
  Public Const DataSetIsNothing As String = "Dataset is nothing!"
  Public Const DataSetNoRecordForEdit As String = "There is no record in dataset for edit!"
  Public Const DataSetNotBrowse As String = "Dataset is not in browse mode!"
  Public Const DataSetNotOpened As String = "Dataset is not opened!"
  ''' <summary>
  ''' The text ends in a colon and a space so that an exception message can be appended directly
  ''' after it.
  ''' </summary>
  Public Const DBException As String = "Database exception occured: "
  Public Const FieldMustHaveValue As String = "Field must contain data ({0:G})!"
  Public Const FieldNotFoundInDataSet As String = "Field ({1:G} not found in dataset!"
  Public Const FieldTypeAndKeyFieldTypeIsNotEqual As String = "Type of field ({0:G}) and key field ({1:G}) is not equal!"
  Public Const IndexAlreadyContainsField As String = "Index already contains field ({0:G})!"
  Public Const TableAlreadyExists As String = "Table ({0:G}) already exists in database!"
  Public Const TableNotFound As String = "Table ({0:G}) not found in database!"
  Public Const ValueTypeNotMatchDataType As String = "Type of value ({0:G}) does not match to field's datatype ({1:G})!"
#End Region
End Class
