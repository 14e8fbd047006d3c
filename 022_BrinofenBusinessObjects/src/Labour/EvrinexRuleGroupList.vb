' Keeps EvrinexRuleGroup items in a plain generic list, with helpers that widen it to EntityBase
' and expose it again as a data reader.
Namespace Labour

    ''' <summary>
    ''' List of EvrinexRuleGroup loaded from all remaining rows of a data reader.
    ''' </summary>
    <Serializable()>
    Public Class EvrinexRuleGroupList
        Inherits Generic.List(Of EvrinexRuleGroup)

#Region " Constructors "

        Public Sub New()
        End Sub

        Public Sub New(ByVal reader As IDataReader)
            Me.New(reader, True)
        End Sub

        ''' <summary>
        ''' Leaves the reader open while building each item, then closes it once, only when
        ''' closeAfterRead is True and it is still open; a reader with no rows gives an empty list.
        ''' </summary>
        Public Sub New(ByVal reader As IDataReader, ByVal closeAfterRead As Boolean)
            Do While reader.Read
                Add(New EvrinexRuleGroup(reader, False))
            Loop
            If Not reader.IsClosed Then
                If closeAfterRead Then
                    reader.Close()
                End If
            End If
        End Sub

#End Region 'Constructors

#Region " Public Methods "

        ''' <summary>
        ''' Returns a separate list, so adding or removing items in one list does not affect the
        ''' other.
        ''' </summary>
        Public Function ToBaseList() As Generic.List(Of Common.Domain.EntityBase)
            Return New Generic.List(Of Common.Domain.EntityBase)(Me.ToArray())
        End Function

        ''' <summary>
        ''' Hands this list and EvrinexRuleGroup.ReaderPropertyInformation to the constructor of the
        ''' returned reader.
        ''' </summary>
        Public Function CreateReader() As RENVATEC.Utilities.MxBusinessObjectDataReader(Of EvrinexRuleGroup)
            Return New RENVATEC.Utilities.MxBusinessObjectDataReader(Of EvrinexRuleGroup)(Me, EvrinexRuleGroup.ReaderPropertyInformation)
        End Function

#End Region 'Public Methods

    End Class
End Namespace
