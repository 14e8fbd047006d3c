' Holds a list of Contact objects that can be filled from every remaining row of a data reader,
' copied item by item, returned as a list of the EntityBase base type, or read back through a data
' reader built from Contact's reader property list.
Option Strict On
Imports RENVATEC.Utilities
Imports Brinofen.Common.Domain
Imports Brinofen.Common.DataAccessLayer

<Serializable()>
Public Class ContactList
	Inherits List(Of Contact)

	Public Sub New()
		MyBase.New()
	End Sub

	Public Sub New(ByVal reader As IDataReader)
		Me.New(reader, True)
	End Sub

	Public Sub New(ByVal reader As IDataReader, ByVal closeAfterRead As Boolean)
		MyBase.New()
		' Reading starts at the reader's current position, so rows the caller already consumed are
		' not included.
		Do While reader.Read()
			MyBase.Add(New Contact(reader, False))
		Loop
		If Not reader.IsClosed AndAlso closeAfterRead Then
			reader.Close()
		End If
	End Sub

	Public Function ToBaseList() As List(Of EntityBase)
		' The new list is separate, but it holds the same Contact objects as this one.
		Return New List(Of EntityBase)(Me.ToArray())
	End Function

	Public Function CreateReader() As MxBusinessObjectDataReader(Of Contact)
		Return New MxBusinessObjectDataReader(Of Contact)(Me, Contact.ReaderPropertyInformation())
	End Function

	Public Function Copy() As ContactList
		Dim copy_ As New ContactList
		For Each Contact_ As Contact In Me
			copy_.Add(New Contact(Contact_))
		Next
		Return copy_
	End Function

End Class
