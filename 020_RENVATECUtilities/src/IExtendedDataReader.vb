' Extends the standard data reader with typed and XML column reads that take fallback values.
Imports System.Data
Imports System.Data.SqlTypes

Public Interface IExtendedDataReader
	Inherits IDataReader

	Function TryGetValue(Of T)(columnName As String, defaultValue As T) As T

	Function TryGetXmlValue(columnName As String, defaultValue As SqlXml) As SqlXml

End Interface
