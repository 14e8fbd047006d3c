' Carries the sign-off details of a banking record: the envelope number, the four signer names and
' their authorised flags, the completed flag, and the BankingID it belongs to. An instance is
' filled from explicit arguments or from an IDictionary, and Items gives the same fields back as a
' lazily built, cached dictionary. Every setter clears that cache. Its keys all appear in a
' Banking object's Items, so a Banking's Items dictionary can be passed to the dictionary
' constructor here.
Imports System
Imports System.Collections
Imports System.Collections.Generic
Imports Microsoft.VisualBasic
Imports System.Xml.Serialization

Imports RENVATEC.Utilities

''' <summary>
''' Holds the eleven sign-off fields together with the Items cache and a shared Empty placeholder.
''' </summary>
<Serializable()> _
Public Class BankingAuthorisation

    Inherits MxBusinessObject

#Region "Private Variables"

    Private _bEDEnvelopeNumber As String
    Private _preparedByName As String
    Private _preparedByAuthorised As Boolean
    Private _verifiedByName As String
    Private _verifiedByAuthorised As Boolean
    Private _bankedByName As String
    Private _bankedByAuthorised As Boolean
    Private _witnessedByName As String
    Private _witnessedByAuthorised As Boolean
    Private _completed As Boolean
    ''' <summary>
    ''' Set through the BankingID key, the same key name Banking uses for its own identifier.
    ''' </summary>
    Private _bankingID As Long


#End Region

#Region "Properties"
    Public Property BEDEnvelopeNumber As String
        Get
            Return _bEDEnvelopeNumber
        End Get
        Set(value As String)
            _bEDEnvelopeNumber = value
            ' Each setter clears the cached Items dictionary so that the next read rebuilds it
            ' with the new value. Without this, Items would keep returning the old one.
            _items = Nothing
        End Set
    End Property
    Public Property PreparedByName As String
        Get
            Return _preparedByName
        End Get
        Set(value As String)
            _preparedByName = value
            _items = Nothing
        End Set
    End Property
    Public Property PreparedByAuthorised As Boolean
        Get
            Return _preparedByAuthorised
        End Get
        Set(value As Boolean)
            _preparedByAuthorised = value
            _items = Nothing
        End Set
    End Property
    Public Property VerifiedByName As String
        Get
            Return _verifiedByName
        End Get
        Set(value As String)
            _verifiedByName = value
            _items = Nothing
        End Set
    End Property
    Public Property VerifiedByAuthorised As Boolean
        Get
            Return _verifiedByAuthorised
        End Get
        Set(value As Boolean)
            _verifiedByAuthorised = value
            _items = Nothing
        End Set
    End Property
    Public Property BankedByName As String
        Get
            Return _bankedByName
        End Get
        Set(value As String)
            _bankedByName = value
            _items = Nothing
        End Set
    End Property
    Public Property BankedByAuthorised As Boolean
        Get
            Return _bankedByAuthorised
        End Get
        Set(value As Boolean)
            _bankedByAuthorised = value
            _items = Nothing
        End Set
    End Property
    Public Property WitnessedByName As String
        Get
            Return _witnessedByName
        End Get
        Set(value As String)
            _witnessedByName = value
            _items = Nothing
        End Set
    End Property
    Public Property WitnessedByAuthorised As Boolean
        Get
            Return _witnessedByAuthorised
        End Get
        Set(value As Boolean)
            _witnessedByAuthorised = value
            _items = Nothing
        End Set
    End Property
    Public Property Completed As Boolean
        Get
            Return _completed
        End Get
        Set(value As Boolean)
            _completed = value
            _items = Nothing
        End Set
    End Property
    Public Property BankingID As Long
        Get
            Return _bankingID
        End Get
        Set(value As Long)
            _bankingID = value
            _items = Nothing
        End Set
    End Property

#End Region

#Region "Constructors"
    ' Constructors
    Public Sub New()
        ' Leaves the fields at language defaults (Nothing, False, 0) rather than at the sentinels
        ' Empty uses.
        MyBase.New()
    End Sub

    ''' <summary>
    ''' Stores the arguments directly in the fields, without any checks.
    ''' </summary>
    Public Sub New(ByVal bEDEnvelopeNumber As String, ByVal preparedByName As String, ByVal preparedByAuthorised As Boolean, ByVal verifiedByName As String, ByVal verifiedByAuthorised As Boolean, ByVal bankedByName As String, ByVal bankedByAuthorised As Boolean, ByVal witnessedByName As String, ByVal witnessedByAuthorised As Boolean, ByVal completed As Boolean, ByVal bankingID As Long)

        _bEDEnvelopeNumber = bEDEnvelopeNumber
        _preparedByName = preparedByName
        _preparedByAuthorised = preparedByAuthorised
        _verifiedByName = verifiedByName
        _verifiedByAuthorised = verifiedByAuthorised
        _bankedByName = bankedByName
        _bankedByAuthorised = bankedByAuthorised
        _witnessedByName = witnessedByName
        _witnessedByAuthorised = witnessedByAuthorised
        _completed = completed
        _bankingID = bankingID
    End Sub

    ''' <summary>
    ''' Reads each field by its key name, with String.Empty, False or Long.MinValue as the fallback.
    ''' </summary>
    Public Sub New (ByVal dictionary As IDictionary)
        _bEDEnvelopeNumber = MxDataUtility.TryGetValueFromDictionary(Of String)(dictionary, "BEDEnvelopeNumber", String.Empty )
        _preparedByName = MxDataUtility.TryGetValueFromDictionary(Of String)(dictionary, "PreparedByName", String.Empty )
        ' Nothing given as a Boolean fallback is False.
        _preparedByAuthorised = MxDataUtility.TryGetValueFromDictionary(Of Boolean)(dictionary, "PreparedByAuthorised", Nothing )
        _verifiedByName = MxDataUtility.TryGetValueFromDictionary(Of String)(dictionary, "VerifiedByName", String.Empty )
        _verifiedByAuthorised = MxDataUtility.TryGetValueFromDictionary(Of Boolean)(dictionary, "VerifiedByAuthorised", Nothing )
        _bankedByName = MxDataUtility.TryGetValueFromDictionary(Of String)(dictionary, "BankedByName", String.Empty )
        _bankedByAuthorised = MxDataUtility.TryGetValueFromDictionary(Of Boolean)(dictionary, "BankedByAuthorised", Nothing )
        _witnessedByName = MxDataUtility.TryGetValueFromDictionary(Of String)(dictionary, "WitnessedByName", String.Empty )
        _witnessedByAuthorised = MxDataUtility.TryGetValueFromDictionary(Of Boolean)(dictionary, "WitnessedByAuthorised", Nothing )
        _completed = MxDataUtility.TryGetValueFromDictionary(Of Boolean)(dictionary, "Completed", Nothing )
        _bankingID = MxDataUtility.TryGetValueFromDictionary(Of Long)(dictionary, "BankingID", Long.MinValue )
    End Sub
#End Region

#Region "MxBusinessObject Requirements"
    ''' <summary>
    ''' Cache behind Items. It is not serialized, so after binary deserialization it is rebuilt on
    ''' first use.
    ''' </summary>
    <XmlIgnore(), NonSerialized()> _
    Private _items As Dictionary(Of String, Object)
    <XmlIgnore()> _
    Public Overrides ReadOnly Property Items() As System.Collections.Generic.Dictionary(Of String, Object)
        Get
            ' The dictionary is built only when the cache is empty. Values are boxed copies, so
            ' edits to the dictionary do not reach the fields.
            If _items Is Nothing Then
                _items = New Dictionary(Of String, Object)()
                _items.Add("BEDEnvelopeNumber", _bEDEnvelopeNumber)
                _items.Add("PreparedByName", _preparedByName)
                _items.Add("PreparedByAuthorised", _preparedByAuthorised)
                _items.Add("VerifiedByName", _verifiedByName)
                _items.Add("VerifiedByAuthorised", _verifiedByAuthorised)
                _items.Add("BankedByName", _bankedByName)
                _items.Add("BankedByAuthorised", _bankedByAuthorised)
                _items.Add("WitnessedByName", _witnessedByName)
                _items.Add("WitnessedByAuthorised", _witnessedByAuthorised)
                _items.Add("Completed", _completed)
                _items.Add("BankingID", _bankingID)
            End If
            ' Returns the cached instance, not a copy.
            Return _items
        End Get
    End Property

    ' Empty property
    Public Shared ReadOnly Property Empty() As BankingAuthorisation
        Get
            ' Created once, on the first read, and then shared by every caller. A change made
            ' through a setter on it is seen by all later readers.
            If _empty Is Nothing Then
                _empty = New BankingAuthorisation()
                With _empty
                    .BEDEnvelopeNumber = String.Empty
                    .PreparedByName = String.Empty
                    .PreparedByAuthorised = Nothing
                    .VerifiedByName = String.Empty
                    .VerifiedByAuthorised = Nothing
                    .BankedByName = String.Empty
                    .BankedByAuthorised = Nothing
                    .WitnessedByName = String.Empty
                    .WitnessedByAuthorised = Nothing
                    .Completed = Nothing
                    ' Long.MinValue matches the dictionary constructor's fallback for BankingID.
                    .BankingID = Long.MinValue
                End With
            End If
            Return _empty
        End Get
    End Property
    ''' <summary>
    ''' Shared backing field for Empty.
    ''' </summary>
    Private Shared _empty As BankingAuthorisation

#End Region

End Class
