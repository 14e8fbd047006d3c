Imports Brinofen.Common.Domain

<Serializable> _
Public Class BankingCloseList
	Inherits List(Of BankingClose)

	Public Sub New()
		MyBase.New
	End Sub

	Public Sub New(ByVal collection As IEnumerable(Of BankingClose))
		MyBase.New(collection)
	End Sub

	'''	<summary>
	'''	Takes an IDataReader containing instance data for a collection of objects
	'''	and return a collection containing the appropriate instances.
	'''	</summary>
	'''	<param name="reader">
	'''	The IDataReader that contains this information
	'''	</param>
	'''	<remarks>
	'''	The collection will be populated from the reader by passing the
	'''	reader to the single entity constructor.
	'''	</remarks>
	Public Sub New(ByVal reader As IDataReader)
		' Defaults to closing the reader once all rows are read.
		Me.New(reader, True)
	End Sub

	''' <summary>
	''' The reader is left open when closeAfterRead is False, so the caller must close it. An
	''' empty reader gives an empty list.
	''' </summary>
	Public Sub New(ByVal reader As IDataReader, ByVal closeAfterRead As Boolean)
			Do While reader.Read
				MyBase.Add(New BankingClose(reader, False))
			Loop
		If Not (reader.IsClosed) Then
			If closeAfterRead Then
				reader.Close()
			End If
		End If
	End Sub

	Public Function ToBaseList As List(Of EntityBase)
		' The new list holds the same BankingClose instances, so changes to them show in both
		' lists.
		Return New List(Of EntityBase)(Me.ToArray)
	End Function

	''' <summary>
	'''   Create a BusinessObjectDataReader on the collection
	''' </summary>
	Public Function CreateReader() As RENVATEC.Utilities.MxBusinessObjectDataReader(Of BankingClose)
		Return New RENVATEC.Utilities.MxBusinessObjectDataReader(Of BankingClose)(Me, BankingClose.ReaderPropertyInformation())
	End Function

	Public Function Copy as BankingCloseList
		dim c As new BankingCloseList
		for each i as BankingClose in me
			' Each element is rebuilt, so the copy shares no BankingClose instances with this
			' list.
			c.Add(new BankingClose(i))
		next
		return c
	End Function
End Class
