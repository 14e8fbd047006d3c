Imports System
Imports System.ComponentModel
Imports System.Data
Imports System.Data.SqlTypes
Imports System.Linq.Expressions
Imports System.Reflection
Imports System.Runtime.CompilerServices
Imports System.Security.Cryptography
Imports System.Xml

''' <summary>
''' Null convention: a database null maps to a sentinel per type, Integer.MinValue, Long.MinValue,
''' Short.MinValue, Single.MinValue, Double.MinValue, Decimal.MinValue and
''' MxConstants.DATETIME_NULL, which MxIsDBNull and the Coalesce functions recognise again. Boolean
''' defaults to False and Byte to 0, which are ordinary values, so for those a null cannot be told
''' apart afterwards.
''' </summary>
Public Module MxDataUtility

    ''' <summary>
    ''' Try to get a value from a reader and if it does not exist then just return the default value.
    ''' </summary>
    ''' <typeparam name="T"></typeparam>
    ''' <param name="schema"></param>
    ''' <param name="reader"></param>
    ''' <param name="columnName"></param>
    ''' <param name="defaultValue"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <Extension>
    Public Function TryGetValueFromReader(Of T)(ByVal schema As DataTable, ByVal reader As IDataReader,
                                                ByVal columnName As String, ByVal defaultValue As T) As T

        ' Apostrophes in the column name are doubled so the DataTable.Select filter stays a valid
        ' string literal, e.g. Guest's Name becomes 'Guest''s Name'.
        Dim obj As Object = Nothing

        'Check to see if the column exists by using the schema table
        Dim column = schema.Select("ColumnName='" & columnName.Replace("'", "''") & "'")
        ' The schema only proves the column exists; GetOrdinal still looks it up by name in the
        ' reader.
        If column.Length > 0 Then
            obj = reader.GetValue(reader.GetOrdinal(columnName))
        End If

        'If the object exists then return it, otherwise return the default value.  Note the schema may have the 
        ' column but it is not always returned on all types of join or load that only returns part of that table.
        If obj Is Nothing OrElse obj Is DBNull.Value Then
            Return defaultValue
        Else
            ' A value that cannot convert to T throws rather than falling back to the default.
            Return CType(obj, T)
        End If

    End Function

    <System.Runtime.CompilerServices.Extension()>
    Public Function TryGetXmlValueFromReader(ByVal reader As IDataReader, ByVal columnName As String,
                                                ByVal defaultValue As SqlXml) As SqlXml
        ' Only IExtendedDataReader can read XML here; any other reader always yields the default,
        ' even when the column exists.
        If TypeOf reader Is IExtendedDataReader Then
            Return DirectCast(reader, IExtendedDataReader).TryGetXmlValue(columnName, defaultValue)
        Else
            Return defaultValue
        End If
    End Function

    ''' <summary>
    ''' Tries to get a value from a reader and if it isn't there just returns the default value.
    ''' Note: For performance while looping swap out call to use schema table instead of catching the exception below.  This function's
    '''           idea probably came from another low performance area of code.
    ''' </summary>
    ''' <typeparam name="T"></typeparam>
    ''' <param name="reader"></param>
    ''' <param name="columnName"></param>
    ''' <param name="defaultValue"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <Extension()>
    Public Function TryGetValueFromReader(Of T)(ByVal reader As IDataReader, ByVal columnName As String,
                                                ByVal defaultValue As T) As T

        ' Extended readers do their own lookup. Otherwise a missing column is detected only by
        ' IndexOutOfRangeException from the name indexer; any other exception propagates.
        If TypeOf reader Is IExtendedDataReader Then
            Return DirectCast(reader, IExtendedDataReader).TryGetValue(Of T)(columnName, defaultValue)
        Else
            Dim obj As [Object]
            Try
                obj = reader(columnName)
            Catch ex As IndexOutOfRangeException
                obj = Nothing
            End Try

            If obj Is Nothing OrElse obj Is DBNull.Value Then
                Return defaultValue
            Else
                Return CType(obj, T)
            End If
        End If

    End Function

    ''' <summary>
    ''' Method to handle getting a value out of a datarow when there is a chance it isn't there (column doesn't exist) it will 
    ''' just return the default value. Intended for stored procedure outputs you don't always specify.
    ''' </summary>
    ''' <typeparam name="T"></typeparam>
    ''' <param name="row"></param>
    ''' <param name="columnName"></param>
    ''' <param name="defaultValue"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <Extension()>
    Public Function TryGetValueFromRow(Of T)(ByVal row As DataRow, ByVal columnName As String, ByVal defaultValue As T) As T

        ' A missing row is treated like a missing column.
        If row Is Nothing Then
            Return defaultValue
        End If

        Dim obj As [Object]
        If row.Table.Columns.Contains(columnName) Then
            obj = row(columnName)
        Else
            obj = Nothing
        End If

        Dim targetType As Type = GetType(T)

        If obj Is Nothing OrElse obj Is DBNull.Value Then
            Return defaultValue
        ElseIf targetType.IsGenericType Then
            Return CType(Convert.ChangeType(obj, New NullableConverter(targetType).UnderlyingType), T)
        Else
            Return CType(obj, T)
        End If

    End Function

    <Extension()>
    Public Function TryGetValueFromDictionary(Of T)(ByVal dictionary As IDictionary, ByVal key As String,
                                                    ByVal defaultValue As T) As T

        ' Only a missing key yields defaultValue. A key present with Nothing goes to the final
        ' CType, giving Nothing for reference and nullable types and zero-like values for other
        ' value types, not defaultValue.
        If dictionary.Contains(key) Then
            Dim targetType As Type = GetType(T)
            Dim value As Object = dictionary(key)
            ' Enum names are matched case-sensitively; an unknown name throws ArgumentException. A
            ' numeric string such as "2" also parses, even if no member has that value.
            If targetType.IsEnum AndAlso TypeOf value Is String Then
                Return CType([Enum].Parse(targetType, CStr(value), False), T)
            ElseIf targetType.IsGenericType AndAlso targetType.IsValueType AndAlso value IsNot Nothing Then
                Return CType(Convert.ChangeType(value, New NullableConverter(targetType).UnderlyingType), T)
            Else
                Return CType(value, T)
            End If
        Else
            Return defaultValue
        End If

    End Function

    ''' <summary>
    ''' Method to handle string value in data conversion flow, do not use inside the database layer (internal methods).
    ''' </summary>
    ''' <param name="value"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <Extension()>
    Public Function StringValue(ByVal value As Object) As String

        ' Nothing as default, so DBNull becomes Nothing rather than an empty string.
        Return StringValue(value, Nothing)

    End Function

    ''' <summary>
    ''' Method to handle string value in data conversion flow, do not use inside the database layer (internal methods).
    ''' </summary>
    ''' <param name="value"></param>
    ''' <param name="defaultValue"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <Extension()>
    Public Function StringValue(ByVal value As Object, ByVal defaultValue As [String]) As [String]

        ' Only DBNull.Value is replaced; Nothing passes through as Nothing and non-string values
        ' go through VB conversion, e.g. 5 becomes "5".
        If value Is DBNull.Value Then
            Return defaultValue
        Else
            Return CType(value, [String])
        End If

    End Function

    ''' <summary>
    ''' Method to handle integer value in data conversion flow, do not use inside the database layer (internal methods).
    ''' </summary>
    ''' <param name="value"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <Extension()>
    Public Function IntegerValue(ByVal value As Object) As Integer

        ' Integer.MinValue is the in-memory null sentinel that MxIsDBNull and CoalesceInteger test
        ' for.
        Return IntegerValue(value, Integer.MinValue)

    End Function

    ''' <summary>
    ''' Method to handle integer value in data conversion flow, do not use inside the database layer (internal methods).
    ''' </summary>
    ''' <param name="value"></param>
    ''' <param name="defaultValue"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <Extension()>
    Public Function IntegerValue(ByVal value As Object, ByVal defaultValue As Integer) As Integer

        ' As in every typed Value function here, only DBNull.Value counts as null; Nothing
        ' converts to 0, not to defaultValue.
        If value Is DBNull.Value Then
            Return defaultValue
        Else
            ' VB conversion applies: "12" becomes 12, 2.5 becomes 2 and 3.5 becomes 4 (rounding to
            ' even), and values beyond the Integer range throw OverflowException.
            Return CType(value, Integer)
        End If

    End Function

    ''' <summary>
    ''' Method to handle long value in data conversion flow, do not use inside the database layer (internal methods).
    ''' </summary>
    ''' <param name="value"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <Extension()>
    Public Function LongValue(ByVal value As Object) As Long

        Return LongValue(value, Long.MinValue)

    End Function

    ''' <summary>
    ''' Method to handle long value in data conversion flow, do not use inside the database layer (internal methods).
    ''' </summary>
    ''' <param name="value"></param>
    ''' <param name="defaultValue"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <Extension()>
    Public Function LongValue(ByVal value As Object, ByVal defaultValue As Long) As Long

        If value Is DBNull.Value Then
            Return defaultValue
        Else
            Return CType(value, Long)
        End If

    End Function

    ''' <summary>
    ''' Method to handle short value in data conversion flow, do not use inside the database layer (internal methods).
    ''' </summary>
    ''' <param name="value"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <Extension()>
    Public Function ShortValue(ByVal value As Object) As Short

        Return ShortValue(value, Short.MinValue)

    End Function

    ''' <summary>
    ''' Method to handle short value in data conversion flow, do not use inside the database layer (internal methods).
    ''' </summary>
    ''' <param name="value"></param>
    ''' <param name="defaultValue"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <Extension()>
    Public Function ShortValue(ByVal value As Object, ByVal defaultValue As Short) As Short

        If value Is DBNull.Value Then
            Return defaultValue
        Else
            ' Values outside -32768 to 32767 throw OverflowException instead of being truncated.
            Return CType(value, Short)
        End If

    End Function

    ''' <summary>
    ''' Method to handle single(float) value in data conversion flow, do not use inside the database layer (internal methods).
    ''' </summary>
    ''' <param name="value"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <Extension()>
    Public Function SingleValue(ByVal value As Object) As [Single]

        Return SingleValue(value, [Single].MinValue)

    End Function

    ''' <summary>
    ''' Method to handle single(float) value in data conversion flow, do not use inside the database layer (internal methods).
    ''' </summary>
    ''' <param name="value"></param>
    ''' <param name="defaultValue"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <Extension()>
    Public Function SingleValue(ByVal value As Object, ByVal defaultValue As [Single]) As [Single]

        If value Is DBNull.Value Then
            Return defaultValue
        Else
            Return CType(value, [Single])
        End If

    End Function

    ''' <summary>
    ''' Method to handle double value in data conversion flow, do not use inside the database layer (internal methods).
    ''' </summary>
    ''' <param name="value"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <Extension()>
    Public Function DoubleValue(ByVal value As Object) As [Double]

        Return DoubleValue(value, [Double].MinValue)

    End Function

    ''' <summary>
    ''' Method to handle double value in data conversion flow, do not use inside the database layer (internal methods).
    ''' </summary>
    ''' <param name="value"></param>
    ''' <param name="defaultValue"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <Extension()>
    Public Function DoubleValue(ByVal value As Object, ByVal defaultValue As [Double]) As [Double]

        If value Is DBNull.Value Then
            Return defaultValue
        Else
            Return CType(value, [Double])
        End If

    End Function

    ''' <summary>
    ''' Method to handle decimal value in data conversion flow, do not use inside the database layer (internal methods).
    ''' </summary>
    ''' <param name="value"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <Extension()>
    Public Function DecimalValue(ByVal value As Object) As [Decimal]

        Return DecimalValue(value, [Decimal].MinValue)

    End Function

    ''' <summary>
    ''' Method to handle decimal value in data conversion flow, do not use inside the database layer (internal methods).
    ''' </summary>
    ''' <param name="value"></param>
    ''' <param name="defaultValue"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <Extension()>
    Public Function DecimalValue(ByVal value As Object, ByVal defaultValue As [Decimal]) As [Decimal]

        If value Is DBNull.Value Then
            Return defaultValue
        Else
            Return CType(value, [Decimal])
        End If

    End Function

    ''' <summary>
    ''' Method to handle datetime value in data conversion flow, do not use inside the database layer (internal methods).
    ''' </summary>
    ''' <param name="value"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <Extension()>
    Public Function DateTimeValue(ByVal value As Object) As DateTime

        ' DATETIME_NULL is the date sentinel that MxIsDBNull also compares against.
        Return DateTimeValue(value, MxConstants.DATETIME_NULL)

    End Function

    ''' <summary>
    ''' Method to handle datetime value in data conversion flow, do not use inside the database layer (internal methods).
    ''' </summary>
    ''' <param name="value"></param>
    ''' <param name="defaultValue"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <Extension()>
    Public Function DateTimeValue(ByVal value As Object, ByVal defaultValue As DateTime) As DateTime

        If value Is DBNull.Value Then
            Return defaultValue
        Else
            Return CType(value, DateTime)
        End If

    End Function

    ''' <summary>
    ''' Method to handle boolean value in data conversion flow, do not use inside the database layer (internal methods).
    ''' </summary>
    ''' <param name="value"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <Extension()>
    Public Function BooleanValue(ByVal value As Object) As [Boolean]

        ' False as default makes a null bit indistinguishable from a stored False.
        Return BooleanValue(value, False)

    End Function

    ''' <summary>
    ''' Method to handle boolean value in data conversion flow, do not use inside the database layer (internal methods).
    ''' </summary>
    ''' <param name="value"></param>
    ''' <param name="defaultValue"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <Extension()>
    Public Function BooleanValue(ByVal value As Object, ByVal defaultValue As [Boolean]) As [Boolean]

        If value Is DBNull.Value Then
            Return defaultValue
        Else
            Return CType(value, [Boolean])
        End If

    End Function

    ''' <summary>
    ''' Method to handle byte value in data conversion flow, do not use inside the database layer (internal methods).
    ''' </summary>
    ''' <param name="value"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <Extension()>
    Public Function ByteValue(ByVal value As Object) As [Byte]

        ' Zero as default makes a null byte indistinguishable from a stored 0.
        Return ByteValue(value, 0)

    End Function

    ''' <summary>
    ''' Method to handle byte value in data conversion flow, do not use inside the database layer (internal methods).
    ''' </summary>
    ''' <param name="value"></param>
    ''' <param name="defaultValue"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <Extension()>
    Public Function ByteValue(ByVal value As Object, ByVal defaultValue As [Byte]) As [Byte]

        If value Is DBNull.Value Then
            Return defaultValue
        Else
            Return CType(value, [Byte])
        End If

    End Function

    ''' <summary>
    ''' General output value method for handling null database values, intended for uncommon usage. its
    ''' Preferred to use the named methods if possible instead when you are generating specific values for
    ''' the output.
    ''' </summary>
    ''' <typeparam name="OutputType"></typeparam>
    ''' <param name="value"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <Extension()>
    Public Function OutputValue(Of OutputType)(ByVal value As Object) As OutputType

        ' Default here is Nothing of OutputType: 0 for numbers, False, or Nothing for reference
        ' types, not the MinValue sentinels the named functions use.
        Return OutputValue(value, DirectCast(Nothing, OutputType))

    End Function

    ''' <summary>
    ''' General output value method for handling null database values, intended for uncommon usage. its
    ''' Preferred to use the named methods if possible instead when you are generating specific values for
    ''' the output.
    ''' </summary>
    ''' <typeparam name="OutputType"></typeparam>
    ''' <param name="value"></param>
    ''' <param name="defaultValue"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <Extension()>
    Public Function OutputValue(Of OutputType)(ByVal value As Object, ByVal defaultValue As OutputType) _
        As OutputType

        If value Is DBNull.Value Then
            Return defaultValue
        Else
            Return CType(value, OutputType)
        End If

    End Function

    ''' <summary>
    ''' Inverse of the sentinel convention: true when a value equals its type's null sentinel, is
    ''' Nothing, or is an INullable reporting IsNull such as SqlInt32.Null. Boolean, Guid and Char
    ''' never count as null, and types without a branch here, Byte included, count as null only when
    ''' Nothing.
    ''' </summary>
    <Extension()>
    Public Function MxIsDBNull(ByVal value As [Object]) As Boolean

        If TypeOf value Is Integer Then
            Return CType(value, Integer) = Integer.MinValue
        ElseIf TypeOf value Is Long Then
            Return CType(value, Long) = Long.MinValue
        ElseIf TypeOf value Is [Single] Then
            Return CType(value, [Single]) = [Single].MinValue
        ElseIf TypeOf value Is [Double] Then
            Return CType(value, [Double]) = [Double].MinValue
        ElseIf TypeOf value Is Short Then
            Return CType(value, Short) = Short.MinValue
        ElseIf TypeOf value Is [Decimal] Then
            Return CType(value, [Decimal]) = [Decimal].MinValue
        ElseIf TypeOf value Is [Boolean] Then
            Return False 'Overlap in boolean and bit
        ElseIf TypeOf value Is [String] Then
            Return DirectCast(value, [String]) Is Nothing
        ElseIf TypeOf value Is Guid Then
            Return False
        ElseIf TypeOf value Is DateTime Then 'Assuming our dates start at 1/1/1752 as MS
            'recommends as the minimum date to avoid conflict with Julian vs Gregorian date
            Return CType(value, DateTime) = MxConstants.DATETIME_NULL
        ElseIf TypeOf value Is Char Then
            Return False
        ElseIf TypeOf value Is INullable Then
            Return CType(value, INullable).IsNull
        Else
            Return value Is Nothing
        End If

    End Function

    ''' <summary>
    ''' Helper function to retrieve previous SQL day of the week.
    ''' </summary>
    ''' <returns>An integer corresponding to the previous day of the week. (Sunday=1)</returns>
    <Extension()>
    Public Function PreviousSqlDayOfWeek(ByVal currentDayOfWeek As Integer) As Integer
        ' Days are numbered Sunday=1 to Saturday=7, so Sunday wraps back to Saturday; any value
        ' outside 1 to 7 throws InvalidOperationException.
        Select Case currentDayOfWeek
            Case 1
                Return 7
            Case 2 To 7
                Return currentDayOfWeek - 1
        End Select
        Throw New InvalidOperationException("Invalid current day of week.")
    End Function

    ''' <summary>
    ''' Helper function to retrieve next SQL day of the week.
    ''' </summary>
    ''' <returns>An integer corresponding to the next day of the week. (Sunday=1)</returns>
    <Extension()>
    Public Function NextSqlDayOfWeek(ByVal currentDayOfWeek As Integer) As Integer
        ' Saturday (7) wraps to Sunday (1); values outside 1 to 7 throw.
        Select Case currentDayOfWeek
            Case 7
                Return 1
            Case 1 To 6
                Return currentDayOfWeek + 1
        End Select
        Throw New InvalidOperationException("Invalid current day of week.")
    End Function

    ''' <summary>
    ''' Fetches a SQL compatible numeric value for the provided date object's day of the week.
    ''' </summary>
    ''' <param name="myDate">A date object.</param>
    ''' <returns>An integer value where Sunday is 1.</returns>
    ''' <remarks></remarks>
    <Extension()>
    Public Function SqlDayOfWeek(ByVal myDate As Date) As Integer
        ' Shifts .NET DayOfWeek, where Sunday is 0, up by one, e.g. Wednesday (3) returns 4. All
        ' seven members are covered, so the Select always returns.
        Select Case myDate.DayOfWeek
            Case DayOfWeek.Monday
                Return 2
            Case DayOfWeek.Tuesday
                Return 3
            Case DayOfWeek.Wednesday
                Return 4
            Case DayOfWeek.Thursday
                Return 5
            Case DayOfWeek.Friday
                Return 6
            Case DayOfWeek.Saturday
                Return 7
            Case DayOfWeek.Sunday
                Return 1
        End Select
    End Function

#Region " Move Try Std Xml "

    ''' <summary>
    ''' Helper Function to extract a string value from an XmlAttribute if it exists
    ''' </summary>
    ''' <param name="attribute"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function TryGetStringFromAttribute(ByVal attribute As XmlAttribute) As String

        ' The attribute helpers return a sentinel only when the attribute is absent; a present but
        ' empty or malformed value makes Parse throw FormatException.
        If attribute IsNot Nothing Then
            Return attribute.Value
        End If

        'Return custom value
        Return Nothing

    End Function

    ''' <summary>
    ''' Helper Function to extract an integer value from an XmlAttribute if it exists
    ''' </summary>
    ''' <param name="attribute"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function TryGetIntegerFromAttribute(ByVal attribute As XmlAttribute) As Integer

        If attribute IsNot Nothing Then
            Return Integer.Parse(attribute.Value)
        End If

        'Return custom value
        Return Integer.MinValue

    End Function

    ''' <summary>
    ''' Helper Function to extract a long value from an XmlAttribute if it exists
    ''' </summary>
    ''' <param name="attribute"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function TryGetLongFromAttribute(ByVal attribute As XmlAttribute) As Long

        If attribute IsNot Nothing Then
            Return Long.Parse(attribute.Value)
        End If

        'Return custom value
        Return Long.MinValue

    End Function

    ''' <summary>
    ''' Helper Function to extract a short value from an XmlAttribute if it exists
    ''' </summary>
    ''' <param name="attribute"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function TryGetShortFromAttribute(ByVal attribute As XmlAttribute) As Short

        If attribute IsNot Nothing Then
            Return Short.Parse(attribute.Value)
        End If

        'Return custom value
        Return Short.MinValue

    End Function

    ''' <summary>
    ''' Helper Function to extract a double value from an XmlAttribute if it exists
    ''' </summary>
    ''' <param name="attribute"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function TryGetDoubleFromAttribute(ByVal attribute As XmlAttribute) As [Double]

        If attribute IsNot Nothing Then
            ' Double.Parse uses the current culture, so "1.5" can read as 15 or fail where the
            ' comma is the decimal separator.
            Return [Double].Parse(attribute.Value)
        End If

        'Return custom value
        Return [Double].MinValue

    End Function

    ''' <summary>
    ''' Helper Function to extract a single value from an XmlAttribute if it exists
    ''' </summary>
    ''' <param name="attribute"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function TryGetSingleFromAttribute(ByVal attribute As XmlAttribute) As [Single]

        If attribute IsNot Nothing Then
            ' Culture-dependent in the same way as the Double helper.
            Return [Single].Parse(attribute.Value)
        End If

        'Return custom value
        Return [Single].MinValue

    End Function

    ''' <summary>
    ''' Helper Function to extract a byte value from an XmlAttribute if it exists
    ''' </summary>
    ''' <param name="attribute"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function TryGetByteFromAttribute(ByVal attribute As XmlAttribute) As [Byte]

        If attribute IsNot Nothing Then
            Return [Byte].Parse(attribute.Value)
        End If

        'Return custom value
        Return 0

    End Function

    ''' <summary>
    ''' Helper Function to extract a date value from an XmlAttribute if it exists
    ''' </summary>
    ''' <param name="attribute"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function TryGetDateFromAttribute(ByVal attribute As XmlAttribute) As Date

        If attribute IsNot Nothing Then
            ' Date.Parse reads day and month order from the current culture. Absence returns
            ' DATE_NULL, while the DateTime helper returns DATETIME_NULL.
            Return Date.Parse(attribute.Value)
        End If

        'Return custom value
        Return MxConstants.DATE_NULL

    End Function

    ''' <summary>
    ''' Helper Function to extract a datetime value from an XmlAttribute if it exists
    ''' </summary>
    ''' <param name="attribute"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function TryGetDateTimeFromAttribute(ByVal attribute As XmlAttribute) As DateTime

        If attribute IsNot Nothing Then
            Return DateTime.Parse(attribute.Value)
        End If

        'Return custom value
        Return MxConstants.DATETIME_NULL

    End Function

    ''' <summary>
    ''' Helper Function to extract a boolean value from an XmlAttribute if it exists
    ''' </summary>
    ''' <param name="attribute"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function TryGetBooleanFromAttribute(ByVal attribute As XmlAttribute) As Boolean

        If attribute IsNot Nothing Then
            ' Boolean.Parse accepts only "True" or "False", ignoring case and surrounding
            ' whitespace; "1" or "0" throws FormatException.
            Return Boolean.Parse(attribute.Value)
        End If

        'Return custom value
        Return False

    End Function

#End Region

#Region " Database Nulls "

    ''' <summary>
    ''' Given a list of integer values, return the first value that is not a database null.
    ''' If all values are database null, return a database null integer.
    ''' </summary>
    ''' <param name="values"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function CoalesceInteger(ByVal ParamArray values() As Integer) As Integer

        ' A zero is a real value: CoalesceInteger(Integer.MinValue, 0, 5) returns 0. An empty
        ' argument list returns the sentinel.
        For Each nextValue As Integer In values
            If Not nextValue = Integer.MinValue Then
                Return nextValue
            End If
        Next
        Return Integer.MinValue

    End Function

    ''' <summary>
    ''' Given a list of decimal values, return the first value that is not a database null.
    ''' If all values are database null, return a database null decimal.
    ''' </summary>
    ''' <param name="values"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function CoalesceDecimal(ByVal ParamArray values() As Decimal) As [Decimal]

        For Each nextValue As [Decimal] In values
            If Not nextValue = [Decimal].MinValue Then
                Return nextValue
            End If

        Next
        Return [Decimal].MinValue

    End Function

    ''' <summary>
    ''' Given a list of double values, return the first value that is not a database null.
    ''' If all values are database null, return a database null double.
    ''' </summary>
    ''' <param name="values"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function CoalesceDouble(ByVal ParamArray values() As [Double]) As [Double]

        For Each nextValue As [Double] In values
            If Not nextValue = [Double].MinValue Then
                Return nextValue
            End If

        Next
        Return [Double].MinValue

    End Function

    ''' <summary>
    ''' Given a list of long values, return the first value that is not a database null.
    ''' If all values are database null, return a database null long.
    ''' </summary>
    ''' <param name="values"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function CoalesceLong(ByVal ParamArray values() As Long) As Long

        For Each nextValue As Long In values
            If Not nextValue = Long.MinValue Then
                Return nextValue
            End If

        Next
        Return Long.MinValue

    End Function

    ''' <summary>
    ''' Given a list of string values, return the first value that is not null or empty.
    ''' If all values are null or empty, return an empty string.
    ''' </summary>
    ''' <param name="values"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function CoalesceString(ByVal ParamArray values() As [String]) As [String]

        For Each nextValue As [String] In values
            ' Empty strings are skipped like Nothing, and the all-empty result is String.Empty,
            ' not Nothing.
            If Not String.IsNullOrEmpty(nextValue) Then
                Return nextValue
            End If
        Next
        Return String.Empty

    End Function

    ''' <summary>
    ''' Given a list of date values, return the first value that is not a database null.
    ''' If all values are database null, return a database null date.
    ''' </summary>
    ''' <param name="values"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function CoalesceDate(ByVal ParamArray values() As DateTime) As DateTime

        For Each nextValue In values
            ' Compared against DATE_NULL; a value equal to DATETIME_NULL counts as a real date
            ' unless both constants hold the same value.
            If Not nextValue = MxConstants.DATE_NULL Then
                Return nextValue
            End If
        Next
        Return MxConstants.DATE_NULL

    End Function

    ''' <summary>
    ''' Given a list of db values, return the first value  that is not a database null.  Protects tight coupling
    ''' when working with database null values expressed as DBNull.Value.  This function ensures
    ''' that if the database null semantics change, that they change in one place.
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function CoalesceDbValues(ByVal ParamArray values() As [Object]) As [Object]

        For Each nextValue In values
            Dim nextValue1 As [Object] = CType(nextValue, [Object])
            ' IsDBNull is true only for DBNull, so a Nothing entry stops the search and is
            ' returned, looking the same as the all-null result.
            If Not IsDBNull(nextValue1) Then
                Return CType(nextValue1, [Object])
            End If
        Next
        ' All-DBNull or empty input gives Nothing, not DBNull.Value.
        Return Nothing

    End Function

    ''' <summary>
    ''' Effectively the same as CoalesceDbValues(), but returns the first valid Date/DateTime found in the supplied values.
    ''' </summary>
    ''' <returns>The first Date/DateTime found or the database null date</returns>
    ''' <remarks></remarks>
    Public Function CoalesceDbValuesAsDate(ByVal ParamArray values() As [Object]) As DateTime
        Dim ret = CoalesceDbValues(values)
        ' Nothing from either a leading Nothing entry or all-DBNull input becomes DATETIME_NULL.
        If ret Is Nothing Then
            Return MxConstants.DATETIME_NULL
        Else
            ' VB conversion parses a string with the current culture; a value that is neither a
            ' date nor a parsable string throws InvalidCastException.
            Return CType(ret, Date)
        End If
    End Function

#End Region

End Module
