Imports System.Xml.Serialization
Imports Brinofen.Common.Domain

''' <summary>
''' The header of one offline cash-management change waiting to go to the server: which kind of
''' change it is, the id of its header record, and the token that keeps the server from applying
''' it twice.
''' </summary>
<Serializable()> _
Public Class OfflineSync
    Inherits EntityBase

    Private _headerId As Long
    Private _synchronisationType As OfflineSyncType
    Private _syncToken As Guid

    Public Property HeaderId() As Long
        Get
            Return _headerId
        End Get
        Set(ByVal value As Long)
            _headerId = value
            _items = Nothing
        End Set
    End Property

    Public Property SynchronisationType() As OfflineSyncType
        Get
            Return _synchronisationType
        End Get
        Set(ByVal value As OfflineSyncType)
            _synchronisationType = value
            _items = Nothing
        End Set
    End Property

    Public Property SyncToken() As Guid
        Get
            Return _syncToken
        End Get
        Set(ByVal value As Guid)
            _syncToken = value
            _items = Nothing
        End Set
    End Property

    Public Sub New()
    End Sub

    Private _items As Dictionary(Of String, Object)

    <XmlIgnore()> _
    Public Overrides ReadOnly Property Items() As Dictionary(Of String, Object)
        Get
            If _items Is Nothing Then
                _items = New Dictionary(Of String, Object)
                _items.Add("HeaderId", _headerId)
                _items.Add("SynchronisationType", _synchronisationType)
                _items.Add("SyncToken", _syncToken)
            End If
            Return _items
        End Get
    End Property

End Class
