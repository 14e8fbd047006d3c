' Base class for point-of-sale integrations: subclasses supply the name, polling settings,
' database setup, processing and purging, while this class raises status and timer-reset events
' and turns configuration strings into lookup tables. Each subclass calls
' PrepareServiceTypeMappings before GetServiceType, and PrepareNonProductMappings before reading
' _nonProductMapping. Each table is built once and then shared by later calls. A later call with a
' different configuration string does not rebuild it.
Imports Brinofen.BusinessObjects.LiveLink
Imports Brinofen.POS.Common.Interfaces
Imports Brinofen.POS.Common.BusinessObjects
Imports Brinofen.Common.LiveLink.WindowsService


Public MustInherit Class PosCommonBase
    Implements IPosCommon

    ''' <summary>
    ''' Keyed by the upper-cased external code, so lookups ignore case. Stays Nothing until
    ''' PrepareServiceTypeMappings runs.
    ''' </summary>
    Protected _serviceMappings As Dictionary(Of String, SalesServiceType)
    ''' <summary>
    ''' Maps each non-product token to its price, stored as the string form of a Decimal.
    ''' </summary>
    Protected _nonProductMapping As Dictionary(Of String, String)

    Public MustOverride ReadOnly Property PosName As String Implements IPosCommon.PosName
    Public MustOverride ReadOnly Property GatewayEnabled As Boolean Implements IPosCommon.GatewayEnabled
    Public MustOverride ReadOnly Property PollInterval As Integer Implements IPosCommon.PollInterval
    Public MustOverride Sub SetupDatabase() Implements IPosCommon.SetupDatabase
    Public MustOverride Sub ProcessData(ByVal entityId As Integer) Implements IPosCommon.ProcessData
    Public MustOverride Sub PurgeOldData(ByVal daysBeforeObsolete As Integer) Implements IPosCommon.PurgeOldData

    ''' <summary>
    ''' Wraps the type and message as a key/value pair inside a Progress object, so handlers receive
    ''' the same payload shape as the overload below.
    ''' </summary>
    Protected Sub RaiseStatusChanged(ByVal eventType As String, ByVal eventMsg As String)
        Dim e As New KeyValuePair(Of String, String)(eventType, eventMsg)
        RaiseStatusChanged(New Progress(e))
    End Sub

    Protected Sub RaiseStatusChanged(ByVal e As Progress)
        RaiseEvent StatusChangedEvent(Me, e)
    End Sub

    Protected Sub RaiseResetTimerPollElapsedEvent()
        RaiseEvent ResetTimerPollElapsedEvent(Me, EventArgs.Empty)
    End Sub

    Public Event StatusChangedEvent As EventHandler(Of Progress) Implements IPosCommon.StatusChangedEvent

    Public Event ResetTimerPollElapsedEvent As EventHandler Implements IPosCommon.ResetTimerPollElapsedEvent

    Private _LastPollDate As DateTime
    Public Property LastPollDate() As DateTime Implements IPosCommon.LastPollDate
        Get
            Return _LastPollDate
        End Get
        Set(ByVal value As DateTime)
            _LastPollDate = value
        End Set
    End Property

    ''' <summary>
    ''' Only the first call builds the table. Later calls leave the existing entries unchanged,
    ''' whatever string they pass.
    ''' </summary>
    Protected Sub PrepareServiceTypeMappings(serviceTypeMappings As String)
        If _serviceMappings Is Nothing Then
            _serviceMappings = GetServiceTypeMappings(serviceTypeMappings)
        End If
    End Sub

    ''' <summary>
    ''' Expects entries like "Delivery=D;TakeAway=T". An entry without exactly one "=" is skipped
    ''' without a warning. A later entry with the same code overwrites an earlier one. An enum name
    ''' that does not parse, ignoring case, is logged as a warning and dropped.
    ''' </summary>
    Private Function GetServiceTypeMappings(serviceTypeMappings As String) As Dictionary(Of String, SalesServiceType)
        Dim result As New Dictionary(Of String, SalesServiceType)()
        Dim mappings As String() = serviceTypeMappings.Split(";"c)
        For Each mapping As String In mappings
            Dim parts As String() = mapping.Split("="c)
            If parts.Length = 2 Then
                Try
                    result(parts(1).ToUpper()) = CShort([Enum].Parse(GetType(SalesServiceType), parts(0), True))
                Catch caught As ArgumentException
                    LogEvent(EventLogEntryType.Warning, "Service mappings in configuration file are invalid." & "{0} is not a valid key, (value is {1}), Error: {2}", parts(0), parts(1), caught)
                End Try
            End If
        Next
        Return result
    End Function

    ''' <summary>
    ''' Expects groups like "{10,11:2.50};{20:1}". The braces are removed, the part after the first
    ''' colon is the price, and the part before it is a list of tokens. Here "10" and "11" both map
    ''' to 2.50. When a token appears in several groups, the first group wins.
    ''' </summary>
    Protected Sub PrepareNonProductMappings(nonProductMappings As String)
        If _nonProductMapping Is Nothing Then
            _nonProductMapping = New Dictionary(Of String, String)()
            Dim mappings As String() = nonProductMappings.Split(";"c)
            For Each mapping As String In mappings
                Try
                    If Not String.IsNullOrEmpty(mapping) Then
                        mapping = mapping.Replace("{", "").Replace("}", "")
                        Dim nonProductPrice As Decimal = GetNonProductPrice(mapping)
                        ' A group without a colon makes IndexOf return -1, so Substring throws an
                        ' ArgumentOutOfRangeException. That exception is an ArgumentException, so
                        ' it is caught below, and the group is logged and skipped.
                        mapping = mapping.Substring(0, mapping.IndexOf(":"c))
                        Dim tokens = mapping.Split(","c)
                        For Each token In tokens
                            If Not _nonProductMapping.ContainsKey(token) Then
                                _nonProductMapping.Add(token, nonProductPrice)
                            End If
                        Next
                    End If
                Catch caught As ArgumentException
                    LogEvent(EventLogEntryType.Warning, "NonProduct mappings in configuration file are invalid." & "{0} is not a valid key, Error: {1}", mapping, caught)
                End Try
            Next
        End If
    End Sub

    ''' <summary>
    ''' Returns the text after the first colon as a Decimal, or 0 when it doesn't parse. For
    ''' example, "20:abc" gives 0.
    ''' </summary>
    Private Function GetNonProductPrice(nonProductGroup As String) As Decimal
        Dim result As Decimal
        Dim price As Double = 0

        Dim priceString = nonProductGroup.Substring(nonProductGroup.IndexOf(":"c) + 1, nonProductGroup.Length - nonProductGroup.IndexOf(":"c) - 1)
        Dim d As Decimal = CDec(price)
        Dim parsed As Boolean = Decimal.TryParse(priceString, d)
        price = Convert.ToDouble(d)
        If parsed Then
            result = CDec(price)
        End If

        Return result
    End Function

    ''' <summary>
    ''' Calling this before PrepareServiceTypeMappings fails, because _serviceMappings is still
    ''' Nothing. Codes that aren't in the table return Unspecified.
    ''' </summary>
    Protected Overridable Function GetServiceType(value As String) As SalesServiceType
        If _serviceMappings.ContainsKey(value.ToUpper()) Then
            Return _serviceMappings(value.ToUpper())
        End If

        Return SalesServiceType.Unspecified
    End Function

    ''' <summary>
    ''' Passes an empty string to RegRead as the fallback value.
    ''' </summary>
    Protected Function GetStoreNumber() As String
        Return RegRead(Microsoft.Win32.Registry.LocalMachine, LiveLinkServiceRegistryKey, LiveLinkServiceRegistryKeyNameStoreNumber, "")
    End Function
End Class
