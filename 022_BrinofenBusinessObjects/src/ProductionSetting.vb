' Holds one production-settings row as four typed fields and can be built from explicit values, a
' data reader's current row, a keyed dictionary or another instance. Every setter clears the
' cached Items dictionary so that it is rebuilt from the fields the next time it is read. Empty
' returns one shared instance holding the same MinValue and empty-string values the dictionary
' constructor falls back to. ProductionSettingList fills itself by reading a reader row by row and
' keeps the reader open between rows.
Imports System
Imports System.Data

Imports System.Xml.Serialization

Imports RENVATEC.Utilities

''' <summary>
''' Represents a ProductionSettings object.
''' </summary>
<Serializable()> _
Public Class ProductionSetting
	Inherits MxBusinessObject

#Region   " Properties "

    ''' <summary>
    ''' Like every setter here, this drops the cached Items dictionary so the next read of Items
    ''' reflects the new value. A setter that skipped this would leave Items returning stale values.
    ''' </summary>
    Public Property ProductionSettingsID() As Int32
        Get
            Return _productionSettingsID
        End Get
        Set(ByVal value As Int32)
            _productionSettingsID = value
            _items = Nothing
        End Set
    End Property
    <DebuggerBrowsable(DebuggerBrowsableState.Never)> _
    Private _productionSettingsID As Int32

    Public Property Description() As String
        Get
            Return _description
        End Get
        Set(ByVal value As String)
            _description = value
            _items = Nothing
        End Set
    End Property
    <DebuggerBrowsable(DebuggerBrowsableState.Never)> _
    Private _description As String

    Public Property OrderLegend() As String
        Get
            Return _orderLegend
        End Get
        Set(ByVal value As String)
            _orderLegend = value
            _items = Nothing
        End Set
    End Property
    <DebuggerBrowsable(DebuggerBrowsableState.Never)> _
    Private _orderLegend As String

    Public Property DefaultEntityID() As Int64
        Get
            Return _defaultEntityID
        End Get
        Set(ByVal value As Int64)
            _defaultEntityID = value
            _items = Nothing
        End Set
    End Property
    <DebuggerBrowsable(DebuggerBrowsableState.Never)> _
    Private _defaultEntityID As Int64

#End Region

#Region   " Constructors "

    Public Sub New()
    End Sub

    ''' <summary>
    ''' Assigns the fields directly instead of through the setters, because _items is still Nothing
    ''' at this point and there is no cache to clear.
    ''' </summary>
    Public Sub New(ByVal productionSettingsID As Int32, ByVal description As String, ByVal orderLegend As String, ByVal defaultEntityID As Int64)
        _productionSettingsID = productionSettingsID
        _description = description
        _orderLegend = orderLegend
        _defaultEntityID = defaultEntityID
    End Sub

    ''' <summary>
    ''' Reads the reader's current row and never calls Read, so the caller must already have
    ''' positioned it. With closeAfterRead left at True the reader is closed afterwards.
    ''' ProductionSettingList passes False so its loop can keep reading. Strings fall back to
    ''' Nothing here, while the dictionary constructor and Empty use String.Empty.
    ''' </summary>
    Public Sub New(ByVal reader As System.Data.IDataReader, Optional ByVal closeAfterRead As Boolean = True)
        _productionSettingsID = MxDataUtility.TryGetValueFromReader(Of Int32)(reader, "ProductionSettingsID", Int32.MinValue)
        _description = MxDataUtility.TryGetValueFromReader(Of String)(reader, "Description", Nothing)
        _orderLegend = MxDataUtility.TryGetValueFromReader(Of String)(reader, "OrderLegend", Nothing)
        _defaultEntityID = MxDataUtility.TryGetValueFromReader(Of Int64)(reader, "DefaultEntityID", Int64.MinValue)
        If closeAfterRead Then reader.Close()
    End Sub

    ''' <summary>
    ''' Reads the same key names that Items produces, so a dictionary taken from Items can be passed
    ''' back in. The numeric fallbacks match Empty.
    ''' </summary>
    Public Sub New(ByVal dictionary As System.Collections.IDictionary)
        _productionSettingsID = MxDataUtility.TryGetValueFromDictionary(Of Int32)(dictionary, "ProductionSettingsID", Int32.MinValue)
        _description = MxDataUtility.TryGetValueFromDictionary(Of String)(dictionary, "Description", String.Empty)
        _orderLegend = MxDataUtility.TryGetValueFromDictionary(Of String)(dictionary, "OrderLegend", String.Empty)
        _defaultEntityID = MxDataUtility.TryGetValueFromDictionary(Of Int64)(dictionary, "DefaultEntityID", Int64.MinValue)
    End Sub

    ''' <summary>
    ''' Copies through the setters, each of which clears _items. A Nothing source raises
    ''' NullReferenceException on the first property read.
    ''' </summary>
    Public Sub New(ByVal source As ProductionSetting)
        Me.ProductionSettingsID = source.ProductionSettingsID
        Me.Description = source.Description
        Me.OrderLegend = source.OrderLegend
        Me.DefaultEntityID = source.DefaultEntityID
    End Sub

#End Region

#Region   " Properties "

    ''' <summary>
    ''' Built once on demand and cached until a setter clears it. The values are boxed into the
    ''' dictionary, so a dictionary obtained earlier keeps its old values after a setter runs.
    ''' </summary>
    <XmlIgnore()> _
    Public Overrides ReadOnly Property Items() As System.Collections.Generic.Dictionary(Of String, Object)
        Get
            If _items Is Nothing Then

                _items = New Dictionary(Of String, Object)
                _items.Add("ProductionSettingsID", _productionSettingsID)
                _items.Add("Description", _description)
                _items.Add("OrderLegend", _orderLegend)
                _items.Add("DefaultEntityID", _defaultEntityID)

            End If
            Return _items
        End Get
    End Property
    Private _items As Dictionary(Of String, Object)

    ''' <summary>
    ''' Lazily creates one shared instance and returns it on every call, so a change made through
    ''' its public setters is seen by every later caller.
    ''' </summary>
    Public Shared ReadOnly Property Empty() As ProductionSetting
        Get
            If _empty Is Nothing Then
                _empty = New ProductionSetting()
                With _empty
                    .ProductionSettingsID = Int32.MinValue
                    .Description = String.Empty
                    .OrderLegend = String.Empty
                    .DefaultEntityID = Int64.MinValue
                End With
            End If
            Return _empty
        End Get
    End Property
    <DebuggerBrowsable(DebuggerBrowsableState.Never)> _
    Private Shared _empty As ProductionSetting

#End Region

End Class

''' <summary>
''' Represents a list of ProductionSetting objects.
''' </summary>
<Serializable()> _
Public Class ProductionSettingList
    Inherits System.Collections.Generic.List(Of ProductionSetting)

    Public Sub New()
    End Sub

    ''' <summary>
    ''' Builds each item with closeAfterRead False so the reader stays open for the next row, then
    ''' closes the reader once Read returns False, unless it is already closed. A result with no
    ''' rows gives an empty list and a closed reader.
    ''' </summary>
    Public Sub New(ByVal reader As System.Data.IDataReader)
        Do While reader.Read()
            Me.Add(New ProductionSetting(reader, False))
        Loop
        If Not reader.IsClosed Then reader.Close()
    End Sub

    ''' <summary>
    ''' Returns a new list typed for the base class that holds the same ProductionSetting
    ''' references.
    ''' </summary>
    Public Function ToBusinessObjectList() As System.Collections.Generic.List(Of MxBusinessObject)
        Return New System.Collections.Generic.List(Of MxBusinessObject)(Me.ToArray())
    End Function

End Class
