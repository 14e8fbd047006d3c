Imports System.Data
Imports Brinofen.Common
Imports RENVATEC.Utilities

''' <summary>
''' Strongly-typed collection of <see cref="AttendShiftBreak" /> objects.
''' </summary>
<Serializable()> _
Public Class AttendShiftBreakList
	Inherits List(Of AttendShiftBreak)


	#Region " Public Functions "

	''' <summary>
	''' Find and return an active break for the supplied shift.
	''' </summary>
	''' <param name="shift">The shift that we wish to find an active break for.</param>
	Public Function FindActiveBreak(ByVal shift As AttendShift) As AttendShiftBreak
		' The result is Nothing when no open break matches.
		Dim retVal As AttendShiftBreak = Nothing

		For Each s As AttendShiftBreak In Me
			' An open break has a start time but its end time is still
			' MxConstants.DATETIME_NULL. Only the first match in list order is returned, even
			' if several open breaks share the shift. shift is dereferenced only after both
			' time checks pass, so a Nothing shift throws only when an open break exists.
			If (s.BreakStartTime <> MxConstants.DATETIME_NULL AndAlso s.BreakEndTime = MxConstants.DATETIME_NULL AndAlso s.AttendShiftID = shift.AttendShiftID) Then
				retVal = s
				Exit For
			End If
		Next

		Return retVal
	End Function

	#End Region

	#Region " Constructors "

	''' <summary>
	''' Creates a new instance of <see cref="AttendShiftBreakList" />.
	''' </summary>
	''' <remarks>Creates an empty instance of <see cref="AttendShiftBreakList" />.</remarks>
	Public Sub New()
		MyBase.New()
	End Sub

	''' <summary>
	''' Creates a new instance of <see cref="AttendShiftBreakList" /> using the current row
	''' from the specified <see cref="IDataReader" />.
	''' </summary>
	''' <param name="reader"><see cref="IDataReader" /> to populate from.</param>
	Public Sub New(ByVal reader As IDataReader)
		Me.New(reader, True)
	End Sub

	''' <summary>
	''' Creates a new instance of <see cref="AttendShiftBreakList" /> using the current row
	''' from the specified <see cref="IDataReader" />.
	''' </summary>
	''' <param name="reader"><see cref="IDataReader" /> to populate from.</param>
	''' <param name="closeAfterRead">Determines whether the reader is closed after reading.</param>
	Public Sub New(ByVal reader As IDataReader, ByVal closeAfterRead As Boolean)
		MyBase.New()
		' Every remaining row is read. False keeps each item from closing the reader after its
		' own row.
		While (reader.Read())
			Me.Add(New AttendShiftBreak(reader, False))
		End While
		' The reader is left open when closeAfterRead is False, so the caller stays
		' responsible for closing it.
		If (Not reader.IsClosed) Then
			If (closeAfterRead) Then reader.Close()
		End If
	End Sub

	Public Sub New(ByVal table As DataTable)
		MyBase.New()
		Dim row As DataRow
		For Each row In table.Rows
			' Each row becomes one entry. Missing columns take the same sentinels as in the
			' DataRow constructor of AttendShiftBreak.
			Me.Add(New AttendShiftBreak(row))
		Next
	End Sub
	#End Region

	#Region " Public Methods "

	''' <summary>
	''' Creates a copy of this instance as a <see cref="List(Of EntityBase)" />.
	''' </summary>
	Public Function ToBaseList() As System.Collections.Generic.List(Of Domain.EntityBase)
		' The new list holds the same AttendShiftBreak objects, not copies, so a change made
		' through either list is seen by both.
		Return New System.Collections.Generic.List(Of Domain.EntityBase)(ToArray())
	End Function

	''' <summary>
	''' Creates a <see cref="MxBusinessObjectDataReader(Of AttendShiftBreak)" /> instance
	''' using the current collection of <see cref="AttendShiftBreak" /> objects.
	''' </summary>
	''' <remarks>This method can be used with a Datagrid.</remarks>
	''' <example><code>
	'''Dim grdSomething As DataGrid
	'''Dim attendshiftbreaks As AttendShiftBreakList
	'''' Code to populate collection
	'''attendshiftbreaks = bizObject.Get()
	'''grdSomething.DataMember = ""
	'''grdSomething.DataSource = attendshiftbreaks.CreateReader()
	'''grdSomething.DataBind()
	'''</code></example>
	Public Function CreateReader() As MxBusinessObjectDataReader(Of AttendShiftBreak)
		Return New MxBusinessObjectDataReader(Of AttendShiftBreak)(Me, AttendShiftBreak.ReaderPropertyInformation())
	End Function

	''' <summary>
	''' Creates a copy of this instance.
	''' </summary>
	Public Function Copy() As AttendShiftBreakList
		Dim list As New AttendShiftBreakList()
		For Each src As AttendShiftBreak In Me
			' Each entry is a new AttendShiftBreak built through the copy constructor, so a
			' change to the copy's items leaves this list's items untouched.
			list.Add(New AttendShiftBreak(src))
		Next
		Return list
	End Function

	#End Region

End Class
