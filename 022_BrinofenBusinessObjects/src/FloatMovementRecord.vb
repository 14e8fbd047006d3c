''' <summary>
''' Represents a business object that contains a collection of <see cref="FloatMovement"/> objects,
''' and one <see cref="FloatMovementSummary"/> object
''' </summary>
''' <remarks></remarks>
<Serializable()> Public Class FloatMovementRecord
    Inherits MxBusinessObject

#Region " Class Member Declarations "

    ''' <summary>
    ''' Either field may be Nothing. The parameterless constructor, the dictionary constructor
    ''' on a missing key, and Empty all leave them that way, so check before use.
    ''' </summary>
    Private _movements As FloatMovementList
    Private _summary As FloatMovementSummary
    Private _items As System.Collections.Generic.Dictionary(Of String, Object)

#End Region

#Region " Class Properties "

    ''' <summary>
    ''' Collection of <see cref="FloatMovement"/> objects
    ''' </summary>
    ''' <remarks></remarks>
    Public Property Movements() As FloatMovementList
        Get
            Return _movements
        End Get
        Set(ByVal value As FloatMovementList)
            ' Clears the cached Items on every assignment, even when the same list is assigned
            ' again. Unlike FloatMovement, no change notification is raised.
            _movements = value
            _items = Nothing
        End Set
    End Property

    Public Property Summary() As FloatMovementSummary
        Get
            Return _summary
        End Get
        Set(ByVal value As FloatMovementSummary)
            _summary = value
            _items = Nothing
        End Set
    End Property

#End Region
#Region " Constructors "

    ''' <summary>
    ''' Creates a new instance of a FloatMovementRecord object
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub New()

    End Sub

    ''' <summary>
    ''' Creates a new instance of a FloatMovementRecord object from the supplied parameters
    ''' </summary>
    ''' <param name="movements">A collection of <see cref="FloatMovement"/> objects</param>
    ''' <param name="summary">A <see cref="FloatMovementSummary"/> object</param>
    ''' <remarks></remarks>
    Public Sub New(ByVal movements As FloatMovementList, ByVal summary As FloatMovementSummary)
        ' Stores the references as given, without copying or checking them. Later changes made
        ' inside the list are seen through this record.
        _movements = movements
        _summary = summary
    End Sub

    ''' <summary>
    ''' Creates a new instance of a FloatMovementRecord object from the supplied dictionary object
    ''' </summary>
    ''' <param name="dictionary"></param>
    ''' <remarks></remarks>
    Public Sub New(ByVal dictionary As System.Collections.IDictionary)

        ' A missing key falls back to the Nothing passed as the third argument.
        _movements = RENVATEC.Utilities.MxDataUtility.TryGetValueFromDictionary(dictionary, "Movements", DirectCast(Nothing, FloatMovementList))
        _summary = RENVATEC.Utilities.MxDataUtility.TryGetValueFromDictionary(dictionary, "Summary", DirectCast(Nothing, FloatMovementSummary))

    End Sub

#End Region

#Region " Entity Items "

    ''' <summary>
    ''' Contains a <see cref="Generic.Dictionary"/> of the items
    ''' contained in this object
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <System.Xml.Serialization.XmlIgnore()> _
    Public Overrides ReadOnly Property Items() As System.Collections.Generic.Dictionary(Of String, Object)
        Get
            If _items Is Nothing Then
                _items = New System.Collections.Generic.Dictionary(Of String, Object)()


                ' Entries hold references to the same list and summary objects, so edits
                ' inside them show through the cached dictionary. Only replacing them through
                ' the setters makes Items rebuild.
                _items.Add("Movements", _movements)
                _items.Add("Summary", _summary)
            End If

            Return _items
        End Get
    End Property

#End Region

#Region " Empty Instance "

    ''' <summary>
    ''' Private instance of an empty fm record
    ''' </summary>
    ''' <remarks></remarks>
    Private Shared _empty As FloatMovementRecord

    ''' <summary>
    ''' Returns an empty fm record object
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared ReadOnly Property Empty() As FloatMovementRecord
        Get
            ' Shared by all callers. Its Movements and Summary are Nothing, so code iterating
            ' Empty.Movements must check for Nothing first.
            If _empty Is Nothing Then
                _empty = New FloatMovementRecord()

                _empty.Movements = Nothing
                _empty.Summary = Nothing

            End If

            Return _empty
        End Get
    End Property

#End Region

End Class
