' Bundles nine optional cash-management parts into one EntityBase that can be written out as XML:
' sync state, float values, float movements, a banking deposit, a cashup record, a banking record,
' a float count and an audit item. Each property setter raises OnPropertyChanged and clears the
' lazily built Items dictionary only when the value really changes. PropertyInformation lists the
' same nine properties by reflection, so the companion list class can expose its entries through
' an MxBusinessObjectDataReader. The list class also copies entries through the copy constructor
' and converts them to a plain EntityBase list.
Imports Brinofen.Common.Domain
Imports Brinofen.Common.Data
Imports RENVATEC.Utilities

Imports System.IO
Imports System.Xml.Serialization

<Serializable()> _
Public Class OfflineCashManagementClientToServer
    Inherits EntityBase

#Region " Class Member Declarations "

    ''' <summary>
    ''' Each of the nine parts is optional and may stay Nothing, as Empty shows.
    ''' </summary>
    <DebuggerBrowsable(DebuggerBrowsableState.Never)> Private _offlineSync As OfflineSync
    <DebuggerBrowsable(DebuggerBrowsableState.Never)> Private _offlineValues As OfflineFloatValue
    <DebuggerBrowsable(DebuggerBrowsableState.Never)> Private _floatMovement As FloatMovementRecord
    <DebuggerBrowsable(DebuggerBrowsableState.Never)> Private _registerFloatMovement As RegisterFloatMovementRecord
    <DebuggerBrowsable(DebuggerBrowsableState.Never)> Private _bankingDeposit As BankingDeposit
    <DebuggerBrowsable(DebuggerBrowsableState.Never)> Private _cashDeposit As OfflineCashupRecord
    <DebuggerBrowsable(DebuggerBrowsableState.Never)> Private _banking As OfflineBankingRecord
    <DebuggerBrowsable(DebuggerBrowsableState.Never)> Private _floatCount As OfflineFloatCountRecord
    <DebuggerBrowsable(DebuggerBrowsableState.Never)> Private _auditItem As AuditItem
    <DebuggerBrowsable(DebuggerBrowsableState.Never)> Private Shared _empty As OfflineCashManagementClientToServer

#End Region

#Region " Serialize to XML "

    ''' <summary>
    ''' Serializes everything reachable through public read/write members into an XML string,
    ''' leaving out Items because it is marked XmlIgnore. XmlSerializer needs the public
    ''' parameterless constructor below to read such text back.
    ''' </summary>
    Public Function SerializeToXml() As String
        Using writer As New StringWriter
            Dim serializer As New XmlSerializer(GetType(OfflineCashManagementClientToServer))
            serializer.Serialize(writer, Me)
            ' Assigning to the function name stores the result, which is returned after Using
            ' disposes the writer.
            SerializeToXml = writer.ToString
        End Using
    End Function


#End Region

#Region " Business Properties and Methods"

    Public Overridable Property OfflineSync() As OfflineSync
        Get
            Return Me._offlineSync
        End Get
        Set(value As OfflineSync)
            ' The three clauses cover null to a value, a value to a different value, and a value
            ' to null, so an unchanged assignment does nothing. For example, with A stored,
            ' setting A again fails all three clauses and raises no event, while setting Nothing
            ' passes the third. The first clause also keeps Equals from being called on a null
            ' field.
            If (Me._offlineSync Is Nothing AndAlso value IsNot Nothing) OrElse (value IsNot Nothing AndAlso Not Me._offlineSync.Equals(value)) OrElse (value Is Nothing AndAlso Me._offlineSync IsNot Nothing) Then
                Me._offlineSync = value
                Me.OnPropertyChanged("OfflineSync")
                ' Clearing the cache makes the next Items read rebuild from the fields. The other
                ' eight setters follow the same pattern.
                Me._items = Nothing
            End If
        End Set
    End Property

    Public Overridable Property OfflineValues() As OfflineFloatValue
        Get
            Return Me._offlineValues
        End Get
        Set(value As OfflineFloatValue)
            If (Me._offlineValues Is Nothing AndAlso value IsNot Nothing) OrElse (value IsNot Nothing AndAlso Not Me._offlineValues.Equals(value)) OrElse (value Is Nothing AndAlso Me._offlineValues IsNot Nothing) Then
                Me._offlineValues = value
                Me.OnPropertyChanged("OfflineValues")
                Me._items = Nothing
            End If
        End Set
    End Property

    Public Overridable Property FloatMovement() As FloatMovementRecord
        Get
            Return Me._floatMovement
        End Get
        Set(value As FloatMovementRecord)
            If (Me._floatMovement Is Nothing AndAlso value IsNot Nothing) OrElse (value IsNot Nothing AndAlso Not Me._floatMovement.Equals(value)) OrElse (value Is Nothing AndAlso Me._floatMovement IsNot Nothing) Then
                Me._floatMovement = value
                Me.OnPropertyChanged("FloatMovement")
                Me._items = Nothing
            End If
        End Set
    End Property

    Public Overridable Property RegisterFloatMovement() As RegisterFloatMovementRecord
        Get
            Return Me._registerFloatMovement
        End Get
        Set(value As RegisterFloatMovementRecord)
            If (Me._registerFloatMovement Is Nothing AndAlso value IsNot Nothing) OrElse (value IsNot Nothing AndAlso Not Me._registerFloatMovement.Equals(value)) OrElse (value Is Nothing AndAlso Me._registerFloatMovement IsNot Nothing) Then
                Me._registerFloatMovement = value
                Me.OnPropertyChanged("RegisterFloatMovement")
                Me._items = Nothing
            End If
        End Set
    End Property

    Public Overridable Property BankingDeposit() As BankingDeposit
        Get
            Return Me._bankingDeposit
        End Get
        Set(value As BankingDeposit)
            If (Me._bankingDeposit Is Nothing AndAlso value IsNot Nothing) OrElse (value IsNot Nothing AndAlso Not Me._bankingDeposit.Equals(value)) OrElse (value Is Nothing AndAlso Me._bankingDeposit IsNot Nothing) Then
                Me._bankingDeposit = value
                Me.OnPropertyChanged("BankingDeposit")
                Me._items = Nothing
            End If
        End Set
    End Property

    Public Overridable Property CashDeposit() As OfflineCashupRecord
        Get
            Return Me._cashDeposit
        End Get
        Set(value As OfflineCashupRecord)
            If (Me._cashDeposit Is Nothing AndAlso value IsNot Nothing) OrElse (value IsNot Nothing AndAlso Not Me._cashDeposit.Equals(value)) OrElse (value Is Nothing AndAlso Me._cashDeposit IsNot Nothing) Then
                Me._cashDeposit = value
                Me.OnPropertyChanged("CashDeposit")
                Me._items = Nothing
            End If
        End Set
    End Property

    Public Overridable Property Banking() As OfflineBankingRecord
        Get
            Return Me._banking
        End Get
        Set(value As OfflineBankingRecord)
            If (Me._banking Is Nothing AndAlso value IsNot Nothing) OrElse (value IsNot Nothing AndAlso Not Me._banking.Equals(value)) OrElse (value Is Nothing AndAlso Me._banking IsNot Nothing) Then
                Me._banking = value
                Me.OnPropertyChanged("Banking")
                Me._items = Nothing
            End If
        End Set
    End Property

    Public Overridable Property FloatCount() As OfflineFloatCountRecord
        Get
            Return Me._floatCount
        End Get
        Set(value As OfflineFloatCountRecord)
            If (Me._floatCount Is Nothing AndAlso value IsNot Nothing) OrElse (value IsNot Nothing AndAlso Not Me._floatCount.Equals(value)) OrElse (value Is Nothing AndAlso Me._floatCount IsNot Nothing) Then
                Me._floatCount = value
                Me.OnPropertyChanged("FloatCount")
                Me._items = Nothing
            End If
        End Set
    End Property

    Public Overridable Property AuditItem() As AuditItem
        Get
            Return Me._auditItem
        End Get
        Set(value As AuditItem)
            If (Me._auditItem Is Nothing AndAlso value IsNot Nothing) OrElse (value IsNot Nothing AndAlso Not Me._auditItem.Equals(value)) OrElse (value Is Nothing AndAlso Me._auditItem IsNot Nothing) Then
                Me._auditItem = value
                Me.OnPropertyChanged("AuditItem")
                Me._items = Nothing
            End If
        End Set
    End Property

#End Region

#Region " Class Factory "

    ''' <summary>
    ''' Needed by XmlSerializer; it leaves all nine parts Nothing.
    ''' </summary>
    Public Sub New()

    End Sub

    ''' <summary>
    ''' Assigns the fields directly, so no change notifications are raised during construction.
    ''' </summary>
    Public Sub New(offlineSync As OfflineSync, offlineValues As OfflineFloatValue, floatMovement As FloatMovementRecord, registerFloatMovement As RegisterFloatMovementRecord, bankingDeposit As BankingDeposit, cashDeposit As OfflineCashupRecord, banking As OfflineBankingRecord, floatCount As OfflineFloatCountRecord, auditItem As AuditItem)
        Me._offlineSync = offlineSync
        Me._offlineValues = offlineValues
        Me._floatMovement = floatMovement
        Me._registerFloatMovement = registerFloatMovement
        Me._bankingDeposit = bankingDeposit
        Me._cashDeposit = cashDeposit
        Me._banking = banking
        Me._floatCount = floatCount
        Me._auditItem = auditItem
    End Sub

    ''' <summary>
    ''' Reads each part from the dictionary under the same key as its property name, using
    ''' DataHelper with Nothing as the default and bypassing the setters.
    ''' </summary>
    Public Sub New(dictionary As IDictionary)
        Me._offlineSync = DataHelper.TryGetValueFromDictionary(Of OfflineSync)(dictionary, "OfflineSync", Nothing)
        Me._offlineValues = DataHelper.TryGetValueFromDictionary(Of OfflineFloatValue)(dictionary, "OfflineValues", Nothing)
        Me._floatMovement = DataHelper.TryGetValueFromDictionary(Of FloatMovementRecord)(dictionary, "FloatMovement", Nothing)
        Me._registerFloatMovement = DataHelper.TryGetValueFromDictionary(Of RegisterFloatMovementRecord)(dictionary, "RegisterFloatMovement", Nothing)
        Me._bankingDeposit = DataHelper.TryGetValueFromDictionary(Of BankingDeposit)(dictionary, "BankingDeposit", Nothing)
        Me._cashDeposit = DataHelper.TryGetValueFromDictionary(Of OfflineCashupRecord)(dictionary, "CashDeposit", Nothing)
        Me._banking = DataHelper.TryGetValueFromDictionary(Of OfflineBankingRecord)(dictionary, "Banking", Nothing)
        Me._floatCount = DataHelper.TryGetValueFromDictionary(Of OfflineFloatCountRecord)(dictionary, "FloatCount", Nothing)
        Me._auditItem = DataHelper.TryGetValueFromDictionary(Of AuditItem)(dictionary, "AuditItem", Nothing)
    End Sub

    ''' <summary>
    ''' Assigns through the setters, so each non-null part of source raises OnPropertyChanged on the
    ''' new object, and the new object holds whatever each source property returns.
    ''' </summary>
    Public Sub New(source As OfflineCashManagementClientToServer)
        Me.OfflineSync = source.OfflineSync
        Me.OfflineValues = source.OfflineValues
        Me.FloatMovement = source.FloatMovement
        Me.RegisterFloatMovement = source.RegisterFloatMovement
        Me.BankingDeposit = source.BankingDeposit
        Me.CashDeposit = source.CashDeposit
        Me.Banking = source.Banking
        Me.FloatCount = source.FloatCount
        Me.AuditItem = source.AuditItem
    End Sub

#End Region

#Region " CopyFrom, Items, and Empty "

    ''' <summary>
    ''' Cache of name-to-value pairs behind Items; Nothing means it must be rebuilt.
    ''' </summary>
    Private _items As Dictionary(Of String, Object)

    <System.Xml.Serialization.XmlIgnore()> Public Overrides ReadOnly _
    Property Items() As Dictionary(Of String, Object)
        Get
            ' Built from the fields on the first read after construction or a change. It uses the
            ' same key names the dictionary constructor accepts, so a dictionary taken from Items
            ' can feed New(dictionary).
            If Me._items Is Nothing Then
                Me._items = New Dictionary(Of String, Object)
                Me._items.Add("OfflineSync", Me._offlineSync)
                Me._items.Add("OfflineValues", Me._offlineValues)
                Me._items.Add("FloatMovement", Me._floatMovement)
                Me._items.Add("RegisterFloatMovement", Me._registerFloatMovement)
                Me._items.Add("BankingDeposit", Me._bankingDeposit)
                Me._items.Add("CashDeposit", Me._cashDeposit)
                Me._items.Add("Banking", Me._banking)
                Me._items.Add("FloatCount", Me._floatCount)
                Me._items.Add("AuditItem", Me._auditItem)
            End If
            Return Me._items
        End Get
    End Property


    Public Shared ReadOnly Property Empty() As OfflineCashManagementClientToServer
        Get
            ' Created once and shared by every later caller. A new object's fields are already
            ' Nothing, so the Nothing assignments match the current values and raise no
            ' notifications. A property set on this shared instance is seen by every user of
            ' Empty.
            If _empty Is Nothing Then
                _empty = New OfflineCashManagementClientToServer()
                With _empty
                    .OfflineSync = Nothing
                    .OfflineValues = Nothing
                    .FloatMovement = Nothing
                    .RegisterFloatMovement = Nothing
                    .BankingDeposit = Nothing
                    .CashDeposit = Nothing
                    .Banking = Nothing
                    .FloatCount = Nothing
                    .AuditItem = Nothing
                End With
            End If
            Return _empty
        End Get
    End Property

#End Region

#Region " Property Information Collection "

    ''' <summary>
    ''' Collects PropertyInfo objects for the nine parts by name, in a fixed order. Renaming a
    ''' property without updating its string here makes GetProperty return Nothing for that entry.
    ''' </summary>
    Public Shared Function PropertyInformation() As PropertyInfoCollection
        Dim props As PropertyInfoCollection = New PropertyInfoCollection
        Dim type As Type = GetType(OfflineCashManagementClientToServer)
        props.Add(type.GetProperty("OfflineSync"))
        props.Add(type.GetProperty("OfflineValues"))
        props.Add(type.GetProperty("FloatMovement"))
        props.Add(type.GetProperty("RegisterFloatMovement"))
        props.Add(type.GetProperty("BankingDeposit"))
        props.Add(type.GetProperty("CashDeposit"))
        props.Add(type.GetProperty("Banking"))
        props.Add(type.GetProperty("FloatCount"))
        props.Add(type.GetProperty("AuditItem"))
        Return props
    End Function

    ''' <summary>
    ''' The reader's properties are exactly the nine from PropertyInformation, in the same order.
    ''' </summary>
    Public Shared Function ReaderPropertyInformation() As PropertyInfoCollection
        Return PropertyInformation()
    End Function

#End Region

End Class


''' <summary>
''' Holds several of the bundles above and exposes them as an EntityBase list, as a data reader, or
''' as an entry-by-entry copy.
''' </summary>
<Serializable()> _
Public Class OfflineCashManagementClientToServerList
    Inherits List(Of OfflineCashManagementClientToServer)

#Region " Class Factory "

    Public Sub New()

        MyBase.New()

    End Sub

    ''' <summary>
    ''' Takes the given entries in their enumeration order.
    ''' </summary>
    Public Sub New(collection As IEnumerable(Of OfflineCashManagementClientToServer))

        MyBase.New(collection)

    End Sub

#End Region

    ''' <summary>
    ''' Returns a new list, so adding or removing entries there leaves this list unchanged, though
    ''' the entries themselves are the same objects.
    ''' </summary>
    Public Function ToBaseList() As List(Of Brinofen.Common.Domain.EntityBase)
        Return New List(Of Brinofen.Common.Domain.EntityBase)(Me.ToArray)
    End Function

    Public Function CreateReader() As MxBusinessObjectDataReader(Of OfflineCashManagementClientToServer)
        ' Passes this list, together with the nine properties from ReaderPropertyInformation, to a
        ' new MxBusinessObjectDataReader.
        Return New MxBusinessObjectDataReader(Of OfflineCashManagementClientToServer)(Me, OfflineCashManagementClientToServer.ReaderPropertyInformation)
    End Function

    ''' <summary>
    ''' Builds each entry with the copy constructor, so setting a property on a copied entry does
    ''' not change the entry it came from. Each copied entry raises its own change notifications
    ''' while it is being built.
    ''' </summary>
    Public Function Copy() As OfflineCashManagementClientToServerList
        Dim col As OfflineCashManagementClientToServerList = New OfflineCashManagementClientToServerList
        For Each entity As OfflineCashManagementClientToServer In Me
            col.Add(New OfflineCashManagementClientToServer(entity))
        Next
        Return col
    End Function

End Class
