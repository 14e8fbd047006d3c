''' <summary>
''' Exposes an in-memory list of objects as a forward-only IDataReader: each item is one row, and
''' each entry of the supplied property collection is one column. Read moves a cursor over the list
''' and caches the current item. Every typed getter, GetValue, IsDBNull and both indexers then read
''' column i from that cached item through the property's GetValue. Column metadata (name, type,
''' ordinal and count) comes from the property collection alone and needs no current row. The bulk,
''' schema and multi-result members throw NotImplementedException, and closing or disposing releases
''' nothing.
''' </summary>
Public Class MxBusinessObjectDataReader(Of T)
    Implements System.Data.IDataReader

	''' <summary>
	''' Defines the columns: position i in this collection is ordinal i for every getter, and its
	''' Count is FieldCount.
	''' </summary>
	Private _propertyInfo As PropertyInfoCollection
	''' <summary>
	''' The rows, read in list order. The list passed in is held by reference, so changes to it
	''' between Read calls change what later rows return.
	''' </summary>
	Private _data As IList(Of T)

#Region "Public Constructors"

	''' <summary>
	''' Neither argument is checked: a Nothing list fails on the first Read, and a Nothing
	''' collection fails on the first column access.
	''' </summary>
	Public Sub New(data As IList(Of T), propertyInformation As PropertyInfoCollection)

		_data = data
		_propertyInfo = propertyInformation

	End Sub

#End Region

#Region "Implementation of IDataReader"

	''' <summary>
	''' Does nothing, and IsClosed stays False, so a consumer may keep reading after Close.
	''' </summary>
	Public Sub Close() Implements System.Data.IDataReader.Close

	End Sub


	ReadOnly Property Depth() As Integer Implements System.Data.IDataReader.Depth
		Get
			Return 1
		End Get
	End Property

	ReadOnly Property IsClosed() As Boolean Implements System.Data.IDataReader.IsClosed
		Get
			Return False
		End Get
	End Property

	''' <summary>
	''' Cursor into _data; -1 means no row has been read yet, so the first Read moves to index 0.
	''' </summary>
	Private _currentIndex As Integer = -1
	Public Function Read() As Boolean Implements System.Data.IDataReader.Read
		' Stops when the cursor already sits on the last item. With three items, the calls land on
		' 0, 1 and 2 and the fourth returns False. With an empty list, Count - 1 is -1, so the
		' first call returns False. A False result leaves the last row cached.
		If _currentIndex >= _data.Count - 1 Then
			Return False
		End If

		_currentIndex += 1

		' Caches the row so the getters don't index the list on each call; before the first Read
		' this holds the default of T.
		_currentObject = _data(_currentIndex)

		Return True
	End Function

	ReadOnly Property RecordsAffected() As Integer Implements System.Data.IDataReader.RecordsAffected
		Get
			' Reports the total item count, not a number of changed rows, and does not depend on
			' how far Read has gone.
			Return _data.Count
		End Get
	End Property

	ReadOnly Property FieldCount() As Integer Implements System.Data.IDataReader.FieldCount
		Get
			Return _propertyInfo.Count
		End Get
	End Property

	Public Function GetBoolean(i As Integer) As Boolean Implements System.Data.IDataReader.GetBoolean
		' The typed getters use the VB conversion operators rather than a cast, so a compatible
		' value of another type is converted; for example, a Short property read through GetInt32
		' yields an Integer.
		Return CBool(_propertyInfo(i).GetValue(_currentObject, Nothing))
	End Function

	Public Function GetByte(i As Integer) As Byte Implements System.Data.IDataReader.GetByte
		Return CByte(_propertyInfo(i).GetValue(_currentObject, Nothing))
	End Function

	Public Function GetChar(i As Integer) As Char Implements System.Data.IDataReader.GetChar
		Return CChar(_propertyInfo(i).GetValue(_currentObject, Nothing))
	End Function

	Public Function GetChars(i As Integer, fieldoffset As Long, buffer() As Char, bufferoffset As Integer, length As Integer) As Long Implements System.Data.IDataReader.GetChars
		Throw New NotImplementedException
	End Function

	Public Function GetDataTypeName(i As Integer) As String Implements System.Data.IDataReader.GetDataTypeName
		Return _propertyInfo(i).PropertyType.FullName
	End Function

	Public Function GetDateTime(i As Integer) As Date Implements System.Data.IDataReader.GetDateTime
		Return CDate(_propertyInfo(i).GetValue(_currentObject, Nothing))
	End Function

	Public Function GetDecimal(i As Integer) As Decimal Implements System.Data.IDataReader.GetDecimal
		Return CDec(_propertyInfo(i).GetValue(_currentObject, Nothing))
	End Function

	Public Function GetDouble(i As Integer) As Double Implements System.Data.IDataReader.GetDouble
		Return CDbl(_propertyInfo(i).GetValue(_currentObject, Nothing))
	End Function

	Public Function GetFieldType(i As Integer) As System.Type Implements System.Data.IDataReader.GetFieldType
		Return _propertyInfo(i).PropertyType
	End Function

	Public Function GetFloat(i As Integer) As Single Implements System.Data.IDataReader.GetFloat
		Return CSng(_propertyInfo(i).GetValue(_currentObject, Nothing))
	End Function

	Public Function GetGuid(i As Integer) As Guid Implements System.Data.IDataReader.GetGuid
		' A Nothing property value returns Nothing, which for a Guid result is the structure's
		' default value rather than an error; any other non-Guid value fails the DirectCast.
		Dim result As Object = _propertyInfo(i).GetValue(_currentObject, Nothing)
		If result Is Nothing Then
			Return Nothing
		Else
			Return DirectCast(result, Guid)
		End If
	End Function

	Public Function GetInt16(i As Integer) As Short Implements System.Data.IDataReader.GetInt16
		Return CShort(_propertyInfo(i).GetValue(_currentObject, Nothing))
	End Function

	Public Function GetInt32(i As Integer) As Integer Implements System.Data.IDataReader.GetInt32
		Return CInt(_propertyInfo(i).GetValue(_currentObject, Nothing))
	End Function

	Public Function GetInt64(i As Integer) As Long Implements System.Data.IDataReader.GetInt64
		Return CLng(_propertyInfo(i).GetValue(_currentObject, Nothing))
	End Function

	Public Function GetName(i As Integer) As String Implements System.Data.IDataReader.GetName
		Return _propertyInfo(i).Name
	End Function

	Public Function GetOrdinal(name As String) As Integer Implements System.Data.IDataReader.GetOrdinal
		' Looks the property up by name, then maps it back to its position, so the ordinal matches
		' the one that GetName and the getters use.
		Return _propertyInfo.IndexOf(_propertyInfo.Item(name))
	End Function

	Public Function GetString(i As Integer) As String Implements System.Data.IDataReader.GetString
		Return CStr(_propertyInfo(i).GetValue(_currentObject, Nothing))
	End Function

	Public Function GetValue(i As Integer) As Object Implements System.Data.IDataReader.GetValue
		Return _propertyInfo(i).GetValue(_currentObject, Nothing)
	End Function

	Public Function IsDBNull(i As Integer) As Boolean Implements System.Data.IDataReader.IsDBNull
		' Delegates the null test to MxDataUtility.MxIsDBNull, applied to the raw property value
		' of the current row.
		Return MxDataUtility.MxIsDBNull(_propertyInfo(i).GetValue(_currentObject, Nothing))
	End Function

	Default ReadOnly Property Item(i As Integer) As Object Implements System.Data.IDataReader.Item
		Get
			Return GetValue(i)
		End Get
	End Property

	Default ReadOnly Property Item(name As String) As Object Implements System.Data.IDataReader.Item
		Get
			' Name lookup goes straight to the property, skipping GetOrdinal.
			Return _propertyInfo.Item(name).GetValue(_currentObject, Nothing)
		End Get
	End Property

	''' <summary>
	''' Dispose the object
	''' </summary>
	''' <param name="disposing"></param>
	''' <remarks></remarks>
	Protected Overridable Sub Dispose(ByVal disposing As Boolean)
		' No resources are held, so both branches are empty and only the flag is set.
		If Not disposedValue Then
			If disposing Then
			End If
		End If
		Me.disposedValue = True
	End Sub

	''' <summary>
	''' Dispose the object
	''' </summary>
	''' <remarks></remarks>
	Public Sub Dispose() Implements System.IDisposable.Dispose
		' Do not change this code.  Put cleanup code in Dispose(ByVal disposing As Boolean) above.
		Dispose(True)
		GC.SuppressFinalize(Me)
	End Sub


	''' <summary>
	''' The row last returned by Read, shared by every value getter and both indexers.
	''' </summary>
	Private _currentObject As T


	Private disposedValue As Boolean

	Public Function GetBytes(i As Integer, fieldOffset As Long, buffer() As Byte, bufferoffset As Integer, length As Integer) As Long Implements System.Data.IDataReader.GetBytes
		Throw New NotImplementedException
	End Function

	Public Function GetSchemaTable() As System.Data.DataTable Implements System.Data.IDataReader.GetSchemaTable
		Throw New NotImplementedException
	End Function

	Public Function NextResult() As Boolean Implements System.Data.IDataReader.NextResult
		Throw New NotImplementedException
	End Function

	Public Function GetData(i As Integer) As System.Data.IDataReader Implements System.Data.IDataReader.GetData
		Throw New NotImplementedException
	End Function

	Public Function GetValues(values() As Object) As Integer Implements System.Data.IDataReader.GetValues
		Throw New NotImplementedException
	End Function
#End Region

End Class
