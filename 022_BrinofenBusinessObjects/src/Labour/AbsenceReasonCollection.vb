Imports System.Xml.Serialization
Imports Brinofen.Common.Xml.Serialization

Namespace Labour
    ''' <summary>
    ''' Items are keyed by AbsenceReason.Key, so adding a second item with a key already present
    ''' throws an ArgumentException.
    ''' </summary>
    <Serializable()> _
    Public Class AbsenceReasonCollection
        Inherits System.Collections.ObjectModel.KeyedCollection(Of Integer, AbsenceReason)

        ''' <summary>
        ''' Returns a a collection of items that match by paid flag
        ''' </summary>
        ''' <param name="isPaid"></param>
        ''' <remarks></remarks>
        Public Function FindByPaid(ByVal isPaid As Boolean) As AbsenceReasonCollection
            ' The result holds the same instances as this collection, not copies, so edits made
            ' through either collection show in both.
            Dim matchReasons As New AbsenceReasonCollection()
            Dim item As AbsenceReason
            'Get the absence reasons that match the paid flag.
            For Each item In Me.Items
                If item.IsPaid = isPaid Then
                    matchReasons.Add(item)
                End If
            Next
            Return matchReasons
        End Function

        Public Sub New()

        End Sub

        Protected Overrides Function GetKeyForItem(ByVal item As AbsenceReason) As Integer
            Return item.Key
        End Function

        ''' <summary>
        ''' The one-argument form always closes the reader once every row has been read.
        ''' </summary>
        Public Sub New(ByVal reader As IDataReader)
            Me.New(reader, True)
        End Sub

        ''' <summary>
        ''' Reads from the reader's current position to the end. The reader is closed only when
        ''' closeAfterRead is True and it is still open. Otherwise the caller keeps ownership of it.
        ''' </summary>
        Public Sub New(ByVal reader As IDataReader, ByVal closeAfterRead As Boolean)
            While reader.Read
                Me.Add(New AbsenceReason(reader, False))
            End While
            If Not reader.IsClosed() Then
                If closeAfterRead Then
                    reader.Close()
                End If
            End If
        End Sub

        Public Function CreateReader() As RENVATEC.Utilities.MxBusinessObjectDataReader(Of AbsenceReason)
            Return New RENVATEC.Utilities.MxBusinessObjectDataReader(Of AbsenceReason)(Me, AbsenceReason.ReaderPropertyInformation())
        End Function

        ''' <summary>
        ''' Adds items to the list that do not already exist in the list.  Condition to
        ''' exist in the list is that the key doesn't already exist in the list
        ''' </summary>
        ''' <param name="rangeToAdd"></param>
        ''' <remarks></remarks>
        Public Sub AddRange(ByVal rangeToAdd As System.Collections.Generic.IList(Of AbsenceReason))
            Dim item As AbsenceReason
            For Each item In rangeToAdd
                ' Items whose key is already present are skipped rather than replacing the
                ' existing instance. Within rangeToAdd, the first item with a given key wins.
                If Not Me.Contains(item.Key) Then
                    Me.Add(item)
                End If
            Next
        End Sub

        ''' <summary>
        ''' If the item exists in the list then set it as the reference, otherwise set the provided default.
        ''' The default can be an item not in the list as well.
        ''' </summary>
        ''' <param name="key"></param>
        ''' <param name="value">Returning value.</param>
        ''' <param name="defaultValue">Optional default value to set in value if the requested item is not in the list.</param>
        ''' <remarks></remarks>
        Public Sub TryGetValue(ByVal key As Integer, ByRef value As AbsenceReason, Optional ByVal defaultValue As AbsenceReason = Nothing)
            ' A missing key gives defaultValue rather than throwing, and defaultValue is Nothing
            ' unless one is passed.
            If Me.Contains(key) Then
                value = Me(key)
            Else
                value = defaultValue
            End If
        End Sub

        ''' <summary>
        ''' Calls the protected version of SetItem on the base collection object.  Exposed here so that changes can
        ''' trigger the collection changed event.
        ''' </summary>
        ''' <param name="index"></param>
        ''' <param name="item"></param>
        ''' <remarks></remarks>
        Public Sub ChangeItem(ByVal index As Integer, ByVal item As AbsenceReason)
            MyBase.SetItem(index, item)
        End Sub

        ''' <summary>
        ''' Calls the protected version of SetItem on the base collection object.  Exposed here so that changes can
        ''' trigger the collection changed event.  The item must exist in the list before it can be changed.
        ''' </summary>
        ''' <param name="item"></param>
        ''' <remarks></remarks>
        Public Sub ChangeItem(ByVal item As AbsenceReason)
            ' IndexOf matches the item itself, not its key. An item not in the list gives -1,
            ' which SetItem rejects with an ArgumentOutOfRangeException.
            Dim index As Integer = Me.Items.IndexOf(item)
            MyBase.SetItem(index, item)
        End Sub

        ''' <summary>
        ''' Creates and returns a deep copy of the collection
        ''' </summary>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Function Copy() As AbsenceReasonCollection
            Dim returnCollection As New AbsenceReasonCollection
            Dim item As AbsenceReason
            'Create a deep copy of the collection
            For Each item In Me
                returnCollection.Add(New AbsenceReason(item))
            Next
            Return returnCollection
        End Function

    End Class
End Namespace
