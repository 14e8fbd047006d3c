' Pairs a property name with a directive string, and ValidationDirectiveCollection stores these
' pairs and looks them up by property name. As in the other business objects, setters clear a
' cached Items dictionary, and Empty returns one shared instance with both strings set to
' String.Empty. The collection's AddRange keeps the first directive it meets for a name and skips
' later ones. TryGetValue returns a caller-supplied default for an unknown name, and CreateReader
' exposes the pairs through MxBusinessObjectDataReader using ReaderPropertyInformation.
Imports System
Imports System.Collections.Generic
Imports System.Collections.ObjectModel

''' <summary>
''' Represents a ValidationDirective custom business object.
''' </summary>
<Serializable> Public Class ValidationDirective : Inherits MxBusinessObject

#Region " Field declarations "
    Private _propertyName As String
    Private _directive As String
    ''' <summary>
    ''' Created by Empty on first access and then reused by every caller.
    ''' </summary>
    Private Shared _empty As ValidationDirective
    ''' <summary>
    ''' Cache behind Items; both setters set it back to Nothing so it is rebuilt from the current
    ''' values.
    ''' </summary>
    Private _items As Dictionary(Of String, Object)

#End Region

#Region " Properties "

    Public Overridable Property PropertyName() As String
        Get
            Return Me._propertyName
        End Get
        Set(ByVal value As String)
            Me._propertyName = value
            Me._items = Nothing
        End Set
    End Property

    Public Overridable Property Directive() As String
        Get
            Return Me._directive
        End Get
        Set(ByVal value As String)
            Me._directive = value
            Me._items = Nothing
        End Set
    End Property


#End Region

#Region " Constructor overloads "

    Public Sub New()
        'Default constructor
    End Sub

    ''' <summary>
    ''' Stores both strings as given; a Nothing property name becomes the item's key in a
    ''' ValidationDirectiveCollection unchanged.
    ''' </summary>
    Public Sub New(ByVal propertyName As String, ByVal directive As String)
        'Basic details constructor
        Me._propertyName = propertyName
        Me._directive = directive
    End Sub

    ''' <summary>
    ''' A missing key becomes String.Empty.
    ''' </summary>
    Public Sub New(ByVal dictionary As IDictionary)
        Me._propertyName = RENVATEC.Utilities.MxDataUtility.TryGetValueFromDictionary(Of String)(dictionary, "PropertyName", String.Empty)
        Me._directive = RENVATEC.Utilities.MxDataUtility.TryGetValueFromDictionary(Of String)(dictionary, "Directive", String.Empty)
    End Sub

#End Region

#Region " Method overrides "

    <Xml.Serialization.XmlIgnore()> _
    Public Overrides ReadOnly Property Items() As Dictionary(Of String, Object)
        Get
            If Me._items Is Nothing Then
                ' Snapshot of the two fields, rebuilt only after a setter has cleared it.
                Me._items = New Dictionary(Of String, Object)()
                Me._items.Add("PropertyName", _propertyName)
                Me._items.Add("Directive", _directive)
            End If
            Return Me._items
        End Get
    End Property

#End Region


#Region " Shared property definitions "
    ''' <summary>
    ''' One shared instance; changing its properties changes what every later caller of Empty sees.
    ''' </summary>
    Public Shared ReadOnly Property Empty() As BusinessObjects.ValidationDirective
        Get
            If _empty Is Nothing Then
                _empty = New ValidationDirective()
                With _empty
                    .PropertyName = String.Empty
                    .Directive = String.Empty
                End With
            End If
            Return _empty
        End Get
    End Property
#End Region

#Region " Property information property definitions "
    Public Shared Function PropertyInformation() As RENVATEC.Utilities.PropertyInfoCollection
        Dim result As New RENVATEC.Utilities.PropertyInfoCollection()
        With GetType(ValidationDirective)
            result.Add(.GetProperty("PropertyName"))
            result.Add(.GetProperty("Directive"))
        End With
        Return result
    End Function

    ''' <summary>
    ''' Delegates to PropertyInformation, so both give the same two properties in the same order.
    ''' </summary>
    Public Shared Function ReaderPropertyInformation() As RENVATEC.Utilities.PropertyInfoCollection
        Return ValidationDirective.PropertyInformation
    End Function

#End Region

#Region " Key property definition "

    ''' <summary>
    ''' Supplies the collection key. KeyedCollection records the key when an item is added, so
    ''' changing PropertyName on an item already in a collection leaves it filed under the old name.
    ''' </summary>
    Public ReadOnly Property Key() As String
        Get
            Return Me.PropertyName
        End Get
    End Property

#End Region

End Class

''' <summary>
''' Represents a collection of <see cref="ValidationDirective"></see> business objects.
''' </summary>
<Serializable> _
Public Class ValidationDirectiveCollection
    Inherits KeyedCollection(Of String, ValidationDirective)

    Public Sub New()

    End Sub

    'specify the method to use to get the key from the contained item
    Protected Overrides Function GetKeyForItem(ByVal item As ValidationDirective) As String
        ' KeyedCollection calls this on each insert to learn the key under which to file the item.
        Return item.Key
    End Function

#Region " Method definitions "

    Public Function CreateReader() As RENVATEC.Utilities.MxBusinessObjectDataReader(Of BusinessObjects.ValidationDirective)
        ' Passes the collection itself together with ValidationDirective's property set.
        Return New RENVATEC.Utilities.MxBusinessObjectDataReader(Of BusinessObjects.ValidationDirective)(Me, BusinessObjects.ValidationDirective.ReaderPropertyInformation)
    End Function

#End Region

#Region " Adding to validation Directives "

    Public Sub AddRange(ByVal rangeToAdd As IList(Of ValidationDirective))
        For Each item As ValidationDirective In rangeToAdd
            ' Checks by key first because KeyedCollection.Add throws ArgumentException for a key
            ' it already holds. For example, two directives for "Name" in rangeToAdd leave only
            ' the first, and one already in the collection keeps its place.
            If Me.Contains(item.Key) = False Then
                Me.Add(item)
            End If
        Next
    End Sub

#End Region


#Region " Custom indexer "

    ''' <summary>
    ''' Returns the result through the ByRef value parameter rather than as a Boolean. When key is
    ''' absent, value becomes defaultValue, which is Nothing unless one is supplied.
    ''' </summary>
    Public Sub TryGetValue(ByVal key As String, ByRef value As ValidationDirective, Optional ByVal defaultValue As ValidationDirective = Nothing)
        If Me.Contains(key) Then
            ' Because the argument is a String, this indexer looks the item up by key, not by
            ' position.
            value = Me(key)
        Else
            value = defaultValue
        End If
    End Sub
#End Region

End Class
