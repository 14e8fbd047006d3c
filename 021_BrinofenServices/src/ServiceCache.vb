' Wraps the process-wide ASP.NET HttpRuntime cache behind typed, per-kind accessors, so that every
' cache key is built in MakeCacheKey from a CacheKeys member plus an optional extra string. Each
' kind has an Add method that stores only when the key is absent (through Ensure) and a Get method
' (through Retrieve). It also has a Remove method, which passes the key to
' SendClearCacheMessageToServerManager and then calls Delete, and four Insert overloads that
' overwrite (through Save). All of these reach the store only through the Cache property, which
' first runs EnsureHttpRuntime; that method uses the shared _lock to construct one HttpRuntime
' before the shared cache is touched. ClearAll empties the whole cache, and ClearCache drops a
' single raw key or everything.
Option Explicit On

Imports Brinofen.BusinessObjects
Imports System.Web
Imports System.Web.Caching
Imports System.Globalization
Imports System.Threading
Imports Brinofen.Data

''' <summary>
''' Caching Layer that ensures that the "Keys" are created in just one place
''' </summary>
''' <remarks>
''' Type Safety in mind
''' </remarks>
<CLSCompliant(False)> _
Public Class ServiceCache

#Region "Enum"

    ''' <summary>
    ''' Enumeration for differents types of objects placed in the cache
    ''' </summary>
    ''' <remarks>
    ''' aka Key without text, hence Type Safe
    ''' </remarks>
    Friend Enum CacheKeys
        ''' <summary>
        ''' The text before '#' in every key is this member's name, not its number, because
        ''' MakeCacheKey formats the enum value with String.Format. Renaming a member therefore
        ''' moves its data to a new key, while reordering or inserting members changes nothing. No
        ''' member name can contain '#', so the first '#' in a key always ends the kind. As a
        ''' result, keys of different kinds never collide, even when extra itself contains '#'.
        ''' </summary>
        ResourceDictionary
        Localisation
        Customisation
        DatabaseName
        TimeZones
        Currencies
        CashupSettings
        EntityCulture
        ReferenceData
        ListData
        EntityZones
        Entity
        EntityAndStatus
        SystemDefaultCulture
        EntityRecipeZones
    End Enum
#End Region


#Region " Member Variables "

    ''' <summary>
    ''' Holds the single HttpRuntime created by EnsureHttpRuntime. It is only ever tested for
    ''' Nothing and never read for data, because cache access goes through the shared
    ''' HttpRuntime.Cache property.
    ''' </summary>
    Private Shared _httpRuntime As HttpRuntime
    ''' <summary>
    ''' Monitor object guarding only the one-time creation in EnsureHttpRuntime. Cache reads and
    ''' writes are not serialised by it; they rely on the cache's own thread safety.
    ''' </summary>
    Private Shared _lock As Object = New Object

#End Region

#Region "Properties"

    ''' <summary>
    ''' This is the only path to the store for Ensure, Retrieve, Save, Delete, ClearAll and
    ''' ClearCache, so the runtime check runs before every cache operation. After the first call,
    ''' that check costs a single Nothing test.
    ''' </summary>
    Private Shared ReadOnly Property Cache() As Caching.Cache
        Get
            ' Ensure that we have an active HttpApplication object
            EnsureHttpRuntime()

            ' Returns the shared application cache, so every caller of ServiceCache in the
            ' application domain reads and writes one store keyed by plain strings.
            Return HttpRuntime.Cache
        End Get
    End Property

#End Region

#Region " Public Methods "

#Region "Resource Dictionaries"
    ''' <summary>
    ''' Stores value under ResourceDictionary#extra only if nothing is there yet, and the result
    ''' says which happened. If an item already exists under that key, that item is returned and
    ''' value is discarded. Otherwise value is stored with the given dependency, expiry, priority
    ''' and callback, and Nothing comes back. For example, on an empty cache
    ''' AddResourceDictionary(h1) returns Nothing and stores h1; a later AddResourceDictionary(h2)
    ''' returns h1 and leaves h1 cached.
    ''' </summary>
    Public Shared Function AddResourceDictionary(ByVal value As Hashtable, ByVal dependencies As CacheDependency, _
                                                    ByVal absoluteExpiration As DateTime, ByVal slidingExpiration As TimeSpan, _
                                                    ByVal priority As CacheItemPriority, ByVal onRemoveCallback As CacheItemRemovedCallback, Optional ByVal extra As String = "") As Hashtable
        Return Ensure(Of Hashtable)(MakeCacheKey(CacheKeys.ResourceDictionary, extra), value, dependencies, absoluteExpiration, slidingExpiration, priority, onRemoveCallback)
    End Function

    ''' <summary>
    ''' Returns Nothing when the key was never stored and also when the item has expired or been
    ''' evicted, so callers must treat Nothing as a miss and reload. extra must match the value used
    ''' when storing: an item stored with "en" lives at ResourceDictionary#en, while
    ''' GetResourceDictionary() with the default looks up ResourceDictionary# instead.
    ''' </summary>
    Public Shared Function GetResourceDictionary(Optional ByVal extra As String = "") As Hashtable
        Return Retrieve(Of Hashtable)(MakeCacheKey(CacheKeys.ResourceDictionary, extra))
    End Function

    ''' <summary>
    ''' Returns the Hashtable that was removed, or Nothing when nothing was cached under the key, so
    ''' the caller can tell whether anything was dropped.
    ''' </summary>
    Public Shared Function RemoveResourceDictionary(Optional ByVal extra As String = "") As Hashtable
        Dim key = MakeCacheKey(CacheKeys.ResourceDictionary, extra)
        ' The key is built once and reused, so SendClearCacheMessageToServerManager and Delete
        ' both receive exactly the same string, and in that order.
        SendClearCacheMessageToServerManager(key)
        Return Delete(Of Hashtable)(key)
    End Function

    ''' <summary>
    ''' Unconditional overwrite: Cache.Insert replaces any existing item under the key, unlike
    ''' AddResourceDictionary. With this overload the item gets no dependency, no absolute or
    ''' sliding expiry and default priority. It therefore stays until it is removed, cleared or
    ''' evicted under memory pressure.
    ''' </summary>
    Public Shared Sub InsertResourceDictionary(ByVal value As Hashtable, Optional ByVal extra As String = "")
        Save(Of Hashtable)(MakeCacheKey(CacheKeys.ResourceDictionary, extra), value)
    End Sub

    ''' <summary>
    ''' Same overwrite, but the cache drops the item when dependencies reports a change. Passing
    ''' Nothing here behaves like the value-only overload.
    ''' </summary>
    Public Shared Sub InsertResourceDictionary(ByVal value As Hashtable, ByVal dependencies As CacheDependency, Optional ByVal extra As String = "")
        Save(Of Hashtable)(MakeCacheKey(CacheKeys.ResourceDictionary, extra), value, dependencies)
    End Sub
    ''' <summary>
    ''' Only one expiry style may be active. Pass Cache.NoSlidingExpiration together with an
    ''' absolute time, or Cache.NoAbsoluteExpiration together with a sliding span, because the cache
    ''' throws an ArgumentException when both are set.
    ''' </summary>
    Public Shared Sub InsertResourceDictionary(ByVal value As Hashtable, ByVal dependencies As CacheDependency, ByVal absoluteExpiration As DateTime, _
                            ByVal slidingExpiration As TimeSpan, Optional ByVal extra As String = "")
        Save(Of Hashtable)(MakeCacheKey(CacheKeys.ResourceDictionary, extra), value, dependencies, absoluteExpiration, slidingExpiration)
    End Sub
    ''' <summary>
    ''' The cache invokes onRemoveCallback whenever the item leaves for any reason. That includes
    ''' being replaced by a later Insert, removed by RemoveResourceDictionary or ClearCache, swept
    ''' by ClearAll, expiring, or being evicted.
    ''' </summary>
    Public Shared Sub InsertResourceDictionary(ByVal value As Hashtable, ByVal dependencies As CacheDependency, ByVal absoluteExpiration As DateTime, _
                            ByVal slidingExpiration As TimeSpan, ByVal priority As CacheItemPriority, _
                            ByVal onRemoveCallback As CacheItemRemovedCallback, Optional ByVal extra As String = "")
        Save(Of Hashtable)(MakeCacheKey(CacheKeys.ResourceDictionary, extra), value, dependencies, absoluteExpiration, slidingExpiration, priority, onRemoveCallback)
    End Sub

#End Region

#Region "Localisation"

    ''' <summary>
    ''' Same add-if-absent contract under Localisation#extra. One Hashtable is shared by every
    ''' caller using the same extra, so callers that need separate sets must pass a distinguishing
    ''' extra.
    ''' </summary>
    Public Shared Function AddLocalisation(ByVal value As Hashtable, ByVal dependencies As CacheDependency, _
                                                    ByVal absoluteExpiration As DateTime, ByVal slidingExpiration As TimeSpan, _
                                                    ByVal priority As CacheItemPriority, ByVal onRemoveCallback As CacheItemRemovedCallback, Optional ByVal extra As String = "") As Hashtable
        Return Ensure(Of Hashtable)(MakeCacheKey(CacheKeys.Localisation, extra), value, dependencies, absoluteExpiration, slidingExpiration, priority, onRemoveCallback)
    End Function

    ''' <summary>
    ''' A hit is cast back to Hashtable. The cast matches because this class only ever writes the
    ''' Localisation# prefix with a Hashtable. An item placed under the same string by other code
    ''' and of another type would throw an InvalidCastException here.
    ''' </summary>
    Public Shared Function GetLocalisation(Optional ByVal extra As String = "") As Hashtable
        Return Retrieve(Of Hashtable)(MakeCacheKey(CacheKeys.Localisation, extra))
    End Function

    ''' <summary>
    ''' Returns the Hashtable that was cached, or Nothing, so the caller can inspect the old set
    ''' after it has left the cache.
    ''' </summary>
    Public Shared Function RemoveLocalisation(Optional ByVal extra As String = "") As Hashtable
        Dim key = MakeCacheKey(CacheKeys.Localisation, extra)
        SendClearCacheMessageToServerManager(key)
        Return Delete(Of Hashtable)(key)
    End Function
    ''' <summary>
    ''' Overwrites Localisation#extra with no expiry or dependency. Use AddLocalisation instead when
    ''' several threads may build the same data and the first stored copy should win.
    ''' </summary>
    Public Shared Sub InsertLocalisation(ByVal value As Hashtable, Optional ByVal extra As String = "")
        Save(Of Hashtable)(MakeCacheKey(CacheKeys.Localisation, extra), value)
    End Sub

    Public Shared Sub InsertLocalisation(ByVal value As Hashtable, ByVal dependencies As CacheDependency, Optional ByVal extra As String = "")
        Save(Of Hashtable)(MakeCacheKey(CacheKeys.Localisation, extra), value, dependencies)
    End Sub

    Public Shared Sub InsertLocalisation(ByVal value As Hashtable, ByVal dependencies As CacheDependency, ByVal absoluteExpiration As DateTime, _
            ByVal slidingExpiration As TimeSpan, Optional ByVal extra As String = "")
        Save(Of Hashtable)(MakeCacheKey(CacheKeys.Localisation, extra), value, dependencies, absoluteExpiration, slidingExpiration)
    End Sub

    Public Shared Sub InsertLocalisation(ByVal value As Hashtable, ByVal dependencies As CacheDependency, ByVal absoluteExpiration As DateTime, _
            ByVal slidingExpiration As TimeSpan, ByVal priority As CacheItemPriority, _
            ByVal onRemoveCallback As CacheItemRemovedCallback, Optional ByVal extra As String = "")
        Save(Of Hashtable)(MakeCacheKey(CacheKeys.Localisation, extra), value, dependencies, absoluteExpiration, slidingExpiration, priority, onRemoveCallback)
    End Sub

#End Region

#Region "Customisation"

    ''' <summary>
    ''' Add-if-absent for an MxCustomisationSet. When a set is already cached, that existing set is
    ''' returned, and callers that get a non-Nothing result should use it rather than the set they
    ''' passed in.
    ''' </summary>
    Public Shared Function AddCustomisation(ByVal value As MxCustomisationSet, ByVal dependencies As CacheDependency, _
                                                    ByVal absoluteExpiration As DateTime, ByVal slidingExpiration As TimeSpan, _
                                                    ByVal priority As CacheItemPriority, ByVal onRemoveCallback As CacheItemRemovedCallback, Optional ByVal extra As String = "") As MxCustomisationSet
        Return Ensure(Of MxCustomisationSet)(MakeCacheKey(CacheKeys.Customisation, extra), value, dependencies, absoluteExpiration, slidingExpiration, priority, onRemoveCallback)
    End Function

    ''' <summary>
    ''' extra partitions customisation sets: extra "7" reads key Customisation#7, which is separate
    ''' from the default Customisation#.
    ''' </summary>
    Public Shared Function GetCustomisation(Optional ByVal extra As String = "") As MxCustomisationSet
        Return Retrieve(Of MxCustomisationSet)(MakeCacheKey(CacheKeys.Customisation, extra))
    End Function

    ''' <summary>
    ''' The returned set is the one that was cached under the key, or Nothing when there was none.
    ''' </summary>
    Public Shared Function RemoveCustomisation(Optional ByVal extra As String = "") As MxCustomisationSet
        Dim key = MakeCacheKey(CacheKeys.Customisation, extra)
        SendClearCacheMessageToServerManager(key)
        Return Delete(Of MxCustomisationSet)(key)
    End Function
    ''' <summary>
    ''' Each Insert overload here forwards to the Save overload with the same parameter list. extra
    ''' is always the last, optional parameter, so a caller who wants to pass extra positionally
    ''' must first supply every earlier argument of that overload.
    ''' </summary>
    Public Shared Sub InsertCustomisation(ByVal value As MxCustomisationSet, Optional ByVal extra As String = "")
        Save(Of MxCustomisationSet)(MakeCacheKey(CacheKeys.Customisation, extra), value)
    End Sub

    Public Shared Sub InsertCustomisation(ByVal value As MxCustomisationSet, ByVal dependencies As CacheDependency, Optional ByVal extra As String = "")
        Save(Of MxCustomisationSet)(MakeCacheKey(CacheKeys.Customisation, extra), value, dependencies)
    End Sub

    Public Shared Sub InsertCustomisation(ByVal value As MxCustomisationSet, ByVal dependencies As CacheDependency, ByVal absoluteExpiration As DateTime, _
            ByVal slidingExpiration As TimeSpan, Optional ByVal extra As String = "")
        Save(Of MxCustomisationSet)(MakeCacheKey(CacheKeys.Customisation, extra), value, dependencies, absoluteExpiration, slidingExpiration)
    End Sub

    Public Shared Sub InsertCustomisation(ByVal value As MxCustomisationSet, ByVal dependencies As CacheDependency, ByVal absoluteExpiration As DateTime, _
            ByVal slidingExpiration As TimeSpan, ByVal priority As CacheItemPriority, _
            ByVal onRemoveCallback As CacheItemRemovedCallback, Optional ByVal extra As String = "")
        Save(Of MxCustomisationSet)(MakeCacheKey(CacheKeys.Customisation, extra), value, dependencies, absoluteExpiration, slidingExpiration, priority, onRemoveCallback)
    End Sub

#End Region

#Region "Tool DatabaseName"

    ''' <summary>
    ''' Strings use the same generic wrappers with T = String. The result is Nothing when value was
    ''' stored, and the earlier string when one was already cached.
    ''' </summary>
    Public Shared Function AddDatabaseName(ByVal value As String, ByVal dependencies As CacheDependency, _
                                                    ByVal absoluteExpiration As DateTime, ByVal slidingExpiration As TimeSpan, _
                                                    ByVal priority As CacheItemPriority, ByVal onRemoveCallback As CacheItemRemovedCallback, Optional ByVal extra As String = "") As String
        Return Ensure(Of String)(MakeCacheKey(CacheKeys.DatabaseName, extra), value, dependencies, absoluteExpiration, slidingExpiration, priority, onRemoveCallback)
    End Function

    ''' <summary>
    ''' On a miss this returns Nothing, not an empty string, so callers must test for Nothing before
    ''' using the name.
    ''' </summary>
    Public Shared Function GetDatabaseName(Optional ByVal extra As String = "") As String
        Return Retrieve(Of String)(MakeCacheKey(CacheKeys.DatabaseName, extra))
    End Function

    ''' <summary>
    ''' Returns the string that was cached under DatabaseName#extra, or Nothing if the key was
    ''' empty.
    ''' </summary>
    Public Shared Function RemoveDatabaseName(Optional ByVal extra As String = "") As String
        Dim key = MakeCacheKey(CacheKeys.DatabaseName, extra)
        SendClearCacheMessageToServerManager(key)
        Return Delete(Of String)(key)
    End Function

    ''' <summary>
    ''' Overwrites the cached string. The cache rejects a Nothing value with an
    ''' ArgumentNullException, so a name cannot be cleared by inserting Nothing; RemoveDatabaseName
    ''' does that.
    ''' </summary>
    Public Shared Sub InsertDatabaseName(ByVal value As String, Optional ByVal extra As String = "")
        Save(Of String)(MakeCacheKey(CacheKeys.DatabaseName, extra), value)
    End Sub

    Public Shared Sub InsertDatabaseName(ByVal value As String, ByVal dependencies As CacheDependency, Optional ByVal extra As String = "")
        Save(Of String)(MakeCacheKey(CacheKeys.DatabaseName, extra), value, dependencies)
    End Sub

    Public Shared Sub InsertDatabaseName(ByVal value As String, ByVal dependencies As CacheDependency, ByVal absoluteExpiration As DateTime, _
            ByVal slidingExpiration As TimeSpan, Optional ByVal extra As String = "")
        Save(Of String)(MakeCacheKey(CacheKeys.DatabaseName, extra), value, dependencies, absoluteExpiration, slidingExpiration)
    End Sub

    Public Shared Sub InsertDatabaseName(ByVal value As String, ByVal dependencies As CacheDependency, ByVal absoluteExpiration As DateTime, _
            ByVal slidingExpiration As TimeSpan, ByVal priority As CacheItemPriority, _
            ByVal onRemoveCallback As CacheItemRemovedCallback, Optional ByVal extra As String = "")
        Save(Of String)(MakeCacheKey(CacheKeys.DatabaseName, extra), value, dependencies, absoluteExpiration, slidingExpiration, priority, onRemoveCallback)
    End Sub

#End Region

#Region "TimeZones"

    ''' <summary>
    ''' Caches a DataSet. When another DataSet is already cached, Ensure leaves the passed one
    ''' unstored and returns the cached one.
    ''' </summary>
    Public Shared Function AddTimeZones(ByVal value As DataSet, ByVal dependencies As CacheDependency, _
                                                    ByVal absoluteExpiration As DateTime, ByVal slidingExpiration As TimeSpan, _
                                                    ByVal priority As CacheItemPriority, ByVal onRemoveCallback As CacheItemRemovedCallback, Optional ByVal extra As String = "") As DataSet
        Return Ensure(Of DataSet)(MakeCacheKey(CacheKeys.TimeZones, extra), value, dependencies, absoluteExpiration, slidingExpiration, priority, onRemoveCallback)
    End Function

    ''' <summary>
    ''' Casts the cached object back to DataSet, giving Nothing on a miss.
    ''' </summary>
    Public Shared Function GetTimeZones(Optional ByVal extra As String = "") As DataSet
        Return Retrieve(Of DataSet)(MakeCacheKey(CacheKeys.TimeZones, extra))
    End Function

    ''' <summary>
    ''' Returns the DataSet that was removed, or Nothing if TimeZones#extra held nothing.
    ''' </summary>
    Public Shared Function RemoveTimeZones(Optional ByVal extra As String = "") As DataSet
        Dim key = MakeCacheKey(CacheKeys.TimeZones, extra)
        SendClearCacheMessageToServerManager(key)
        Return Delete(Of DataSet)(key)
    End Function
    Public Shared Sub InsertTimeZones(ByVal value As DataSet, Optional ByVal extra As String = "")
        Save(Of DataSet)(MakeCacheKey(CacheKeys.TimeZones, extra), value)
    End Sub

    Public Shared Sub InsertTimeZones(ByVal value As DataSet, ByVal dependencies As CacheDependency, Optional ByVal extra As String = "")
        Save(Of DataSet)(MakeCacheKey(CacheKeys.TimeZones, extra), value, dependencies)
    End Sub

    ''' <summary>
    ''' Overwrites TimeZones#extra with the given dependency and a single active expiry style. Once
    ''' that expiry passes, GetTimeZones returns Nothing until the data is stored again.
    ''' </summary>
    Public Shared Sub InsertTimeZones(ByVal value As DataSet, ByVal dependencies As CacheDependency, ByVal absoluteExpiration As DateTime, _
            ByVal slidingExpiration As TimeSpan, Optional ByVal extra As String = "")
        Save(Of DataSet)(MakeCacheKey(CacheKeys.TimeZones, extra), value, dependencies, absoluteExpiration, slidingExpiration)
    End Sub

    Public Shared Sub InsertTimeZones(ByVal value As DataSet, ByVal dependencies As CacheDependency, ByVal absoluteExpiration As DateTime, _
            ByVal slidingExpiration As TimeSpan, ByVal priority As CacheItemPriority, _
            ByVal onRemoveCallback As CacheItemRemovedCallback, Optional ByVal extra As String = "")
        Save(Of DataSet)(MakeCacheKey(CacheKeys.TimeZones, extra), value, dependencies, absoluteExpiration, slidingExpiration, priority, onRemoveCallback)
    End Sub

#End Region

#Region "Currencies"

    ''' <summary>
    ''' The whole Long-keyed dictionary is one cache item under Currencies#extra. A change to any
    ''' single currency therefore means inserting or removing the dictionary as a unit.
    ''' </summary>
    Public Shared Function AddCurrencies(ByVal value As Dictionary(Of Long, EntityCurrency), ByVal dependencies As CacheDependency, _
                                                    ByVal absoluteExpiration As DateTime, ByVal slidingExpiration As TimeSpan, _
                                                    ByVal priority As CacheItemPriority, ByVal onRemoveCallback As CacheItemRemovedCallback, Optional ByVal extra As String = "") As Dictionary(Of Long, EntityCurrency)
        Return Ensure(Of Dictionary(Of Long, EntityCurrency))(MakeCacheKey(CacheKeys.Currencies, extra), value, dependencies, absoluteExpiration, slidingExpiration, priority, onRemoveCallback)
    End Function

    ''' <summary>
    ''' Example: after InsertCurrencies(d, "3"), GetCurrencies("3") returns d while GetCurrencies()
    ''' returns Nothing, because keys Currencies#3 and Currencies# differ.
    ''' </summary>
    Public Shared Function GetCurrencies(Optional ByVal extra As String = "") As Dictionary(Of Long, EntityCurrency)
        Return Retrieve(Of Dictionary(Of Long, EntityCurrency))(MakeCacheKey(CacheKeys.Currencies, extra))
    End Function

    ''' <summary>
    ''' Returns the removed dictionary or Nothing. Entries for other extra values stay cached.
    ''' </summary>
    Public Shared Function RemoveCurrencies(Optional ByVal extra As String = "") As Dictionary(Of Long, EntityCurrency)
        Dim key = MakeCacheKey(CacheKeys.Currencies, extra)
        SendClearCacheMessageToServerManager(key)
        Return Delete(Of Dictionary(Of Long, EntityCurrency))(key)
    End Function
    Public Shared Sub InsertCurrencies(ByVal value As Dictionary(Of Long, EntityCurrency), Optional ByVal extra As String = "")
        Save(Of Dictionary(Of Long, EntityCurrency))(MakeCacheKey(CacheKeys.Currencies, extra), value)
    End Sub

    Public Shared Sub InsertCurrencies(ByVal value As Dictionary(Of Long, EntityCurrency), ByVal dependencies As CacheDependency, Optional ByVal extra As String = "")
        Save(Of Dictionary(Of Long, EntityCurrency))(MakeCacheKey(CacheKeys.Currencies, extra), value, dependencies)
    End Sub

    Public Shared Sub InsertCurrencies(ByVal value As Dictionary(Of Long, EntityCurrency), ByVal dependencies As CacheDependency, ByVal absoluteExpiration As DateTime, _
            ByVal slidingExpiration As TimeSpan, Optional ByVal extra As String = "")
        Save(Of Dictionary(Of Long, EntityCurrency))(MakeCacheKey(CacheKeys.Currencies, extra), value, dependencies, absoluteExpiration, slidingExpiration)
    End Sub

    ''' <summary>
    ''' priority only influences which items the cache evicts first under memory pressure. It does
    ''' not change when the absolute or sliding expiry takes effect.
    ''' </summary>
    Public Shared Sub InsertCurrencies(ByVal value As Dictionary(Of Long, EntityCurrency), ByVal dependencies As CacheDependency, ByVal absoluteExpiration As DateTime, _
            ByVal slidingExpiration As TimeSpan, ByVal priority As CacheItemPriority, _
            ByVal onRemoveCallback As CacheItemRemovedCallback, Optional ByVal extra As String = "")
        Save(Of Dictionary(Of Long, EntityCurrency))(MakeCacheKey(CacheKeys.Currencies, extra), value, dependencies, absoluteExpiration, slidingExpiration, priority, onRemoveCallback)
    End Sub

#End Region

#Region "CashUpSettings"

    ''' <summary>
    ''' The key text comes from the enum member CashupSettings, so the key is
    ''' "CashupSettings#extra", spelled differently in case from the stored type CashUpSettings.
    ''' Otherwise it follows the same add-if-absent contract, returning the cached dictionary or
    ''' Nothing.
    ''' </summary>
    Public Shared Function AddCashupSettings(ByVal value As Dictionary(Of Long, CashUpSettings), ByVal dependencies As CacheDependency, _
                                                    ByVal absoluteExpiration As DateTime, ByVal slidingExpiration As TimeSpan, _
                                                    ByVal priority As CacheItemPriority, ByVal onRemoveCallback As CacheItemRemovedCallback, Optional ByVal extra As String = "") As Dictionary(Of Long, CashUpSettings)
        Return Ensure(Of Dictionary(Of Long, CashUpSettings))(MakeCacheKey(CacheKeys.CashupSettings, extra), value, dependencies, absoluteExpiration, slidingExpiration, priority, onRemoveCallback)
    End Function

    ''' <summary>
    ''' Returns the Long-keyed settings dictionary, or Nothing on a miss, expiry or eviction.
    ''' </summary>
    Public Shared Function GetCashupSettings(Optional ByVal extra As String = "") As Dictionary(Of Long, CashUpSettings)
        Return Retrieve(Of Dictionary(Of Long, CashUpSettings))(MakeCacheKey(CacheKeys.CashupSettings, extra))
    End Function

    ''' <summary>
    ''' Removes the item under CashupSettings#extra and returns it, or Nothing if the key was not
    ''' present.
    ''' </summary>
    Public Shared Function RemoveCashupSettings(Optional ByVal extra As String = "") As Dictionary(Of Long, CashUpSettings)
        Dim key = MakeCacheKey(CacheKeys.CashupSettings, extra)
        SendClearCacheMessageToServerManager(key)
        Return Delete(Of Dictionary(Of Long, CashUpSettings))(key)
    End Function
    ''' <summary>
    ''' Overwrites with no dependency or expiry, so the settings persist until removed, cleared or
    ''' evicted.
    ''' </summary>
    Public Shared Sub InsertCashupSettings(ByVal value As Dictionary(Of Long, CashUpSettings), Optional ByVal extra As String = "")
        Save(Of Dictionary(Of Long, CashUpSettings))(MakeCacheKey(CacheKeys.CashupSettings, extra), value)
    End Sub

    Public Shared Sub InsertCashupSettings(ByVal value As Dictionary(Of Long, CashUpSettings), ByVal dependencies As CacheDependency, Optional ByVal extra As String = "")
        Save(Of Dictionary(Of Long, CashUpSettings))(MakeCacheKey(CacheKeys.CashupSettings, extra), value, dependencies)
    End Sub

    Public Shared Sub InsertCashupSettings(ByVal value As Dictionary(Of Long, CashUpSettings), ByVal dependencies As CacheDependency, ByVal absoluteExpiration As DateTime, _
            ByVal slidingExpiration As TimeSpan, Optional ByVal extra As String = "")
        Save(Of Dictionary(Of Long, CashUpSettings))(MakeCacheKey(CacheKeys.CashupSettings, extra), value, dependencies, absoluteExpiration, slidingExpiration)
    End Sub

    Public Shared Sub InsertCashupSettings(ByVal value As Dictionary(Of Long, CashUpSettings), ByVal dependencies As CacheDependency, ByVal absoluteExpiration As DateTime, _
            ByVal slidingExpiration As TimeSpan, ByVal priority As CacheItemPriority, _
            ByVal onRemoveCallback As CacheItemRemovedCallback, Optional ByVal extra As String = "")
        Save(Of Dictionary(Of Long, CashUpSettings))(MakeCacheKey(CacheKeys.CashupSettings, extra), value, dependencies, absoluteExpiration, slidingExpiration, priority, onRemoveCallback)
    End Sub

#End Region

#Region "Entity Culture"

    ''' <summary>
    ''' Caches a dictionary from Long to CultureInfo under EntityCulture#extra. It returns the
    ''' already-cached dictionary instead of storing value when the key exists.
    ''' </summary>
    Public Shared Function AddEntityCulture(ByVal value As Dictionary(Of Long, CultureInfo), ByVal dependencies As CacheDependency, _
                                                   ByVal absoluteExpiration As DateTime, ByVal slidingExpiration As TimeSpan, _
                                                   ByVal priority As CacheItemPriority, ByVal onRemoveCallback As CacheItemRemovedCallback, Optional ByVal extra As String = "") As Dictionary(Of Long, CultureInfo)
        Return Ensure(Of Dictionary(Of Long, CultureInfo))(MakeCacheKey(CacheKeys.EntityCulture, extra), value, dependencies, absoluteExpiration, slidingExpiration, priority, onRemoveCallback)
    End Function

    ''' <summary>
    ''' Returns Nothing on a miss; a caller needing a culture must then rebuild and store the
    ''' dictionary.
    ''' </summary>
    Public Shared Function GetEntityCulture(Optional ByVal extra As String = "") As Dictionary(Of Long, CultureInfo)
        Return Retrieve(Of Dictionary(Of Long, CultureInfo))(MakeCacheKey(CacheKeys.EntityCulture, extra))
    End Function

    ''' <summary>
    ''' Returns the dictionary that was cached, or Nothing.
    ''' </summary>
    Public Shared Function RemoveEntityCulture(Optional ByVal extra As String = "") As Dictionary(Of Long, CultureInfo)
        Dim key = MakeCacheKey(CacheKeys.EntityCulture, extra)
        SendClearCacheMessageToServerManager(key)
        Return Delete(Of Dictionary(Of Long, CultureInfo))(key)
    End Function
    Public Shared Sub InsertEntityCulture(ByVal value As Dictionary(Of Long, CultureInfo), Optional ByVal extra As String = "")
        Save(Of Dictionary(Of Long, CultureInfo))(MakeCacheKey(CacheKeys.EntityCulture, extra), value)
    End Sub

    Public Shared Sub InsertEntityCulture(ByVal value As Dictionary(Of Long, CultureInfo), ByVal dependencies As CacheDependency, Optional ByVal extra As String = "")
        Save(Of Dictionary(Of Long, CultureInfo))(MakeCacheKey(CacheKeys.EntityCulture, extra), value, dependencies)
    End Sub

    ''' <summary>
    ''' Overwrite with a dependency and one expiry style; the other expiry argument must be the
    ''' cache's "no expiration" constant.
    ''' </summary>
    Public Shared Sub InsertEntityCulture(ByVal value As Dictionary(Of Long, CultureInfo), ByVal dependencies As CacheDependency, ByVal absoluteExpiration As DateTime, _
            ByVal slidingExpiration As TimeSpan, Optional ByVal extra As String = "")
        Save(Of Dictionary(Of Long, CultureInfo))(MakeCacheKey(CacheKeys.EntityCulture, extra), value, dependencies, absoluteExpiration, slidingExpiration)
    End Sub

    Public Shared Sub InsertEntityCulture(ByVal value As Dictionary(Of Long, CultureInfo), ByVal dependencies As CacheDependency, ByVal absoluteExpiration As DateTime, _
            ByVal slidingExpiration As TimeSpan, ByVal priority As CacheItemPriority, _
            ByVal onRemoveCallback As CacheItemRemovedCallback, Optional ByVal extra As String = "")
        Save(Of Dictionary(Of Long, CultureInfo))(MakeCacheKey(CacheKeys.EntityCulture, extra), value, dependencies, absoluteExpiration, slidingExpiration, priority, onRemoveCallback)
    End Sub

#End Region

#Region "ReferenceData"

    ''' <summary>
    ''' The dictionary is keyed by String, and the whole map is one item under ReferenceData#extra.
    ''' Add keeps the first stored map and returns it to later callers.
    ''' </summary>
    Public Shared Function AddReferenceData(ByVal value As Dictionary(Of String, ReferenceDataList), ByVal dependencies As CacheDependency, _
                                                   ByVal absoluteExpiration As DateTime, ByVal slidingExpiration As TimeSpan, _
                                                   ByVal priority As CacheItemPriority, ByVal onRemoveCallback As CacheItemRemovedCallback, Optional ByVal extra As String = "") As Dictionary(Of String, ReferenceDataList)
        Return Ensure(Of Dictionary(Of String, ReferenceDataList))(MakeCacheKey(CacheKeys.ReferenceData, extra), value, dependencies, absoluteExpiration, slidingExpiration, priority, onRemoveCallback)
    End Function

    ''' <summary>
    ''' Casts the cached object back to the String-keyed dictionary, giving Nothing on a miss.
    ''' </summary>
    Public Shared Function GetReferenceData(Optional ByVal extra As String = "") As Dictionary(Of String, ReferenceDataList)
        Return Retrieve(Of Dictionary(Of String, ReferenceDataList))(MakeCacheKey(CacheKeys.ReferenceData, extra))
    End Function

    ''' <summary>
    ''' Returns the removed map or Nothing. ListData#extra is a separate key and is not affected.
    ''' </summary>
    Public Shared Function RemoveReferenceData(Optional ByVal extra As String = "") As Dictionary(Of String, ReferenceDataList)
        Dim key = MakeCacheKey(CacheKeys.ReferenceData, extra)
        SendClearCacheMessageToServerManager(key)
        Return Delete(Of Dictionary(Of String, ReferenceDataList))(key)
    End Function

    ''' <summary>
    ''' Overwrites ReferenceData#extra with no dependency or expiry.
    ''' </summary>
    Public Shared Sub InsertReferenceData(ByVal value As Dictionary(Of String, ReferenceDataList), Optional ByVal extra As String = "")
        Save(Of Dictionary(Of String, ReferenceDataList))(MakeCacheKey(CacheKeys.ReferenceData, extra), value)
    End Sub

    Public Shared Sub InsertReferenceData(ByVal value As Dictionary(Of String, ReferenceDataList), ByVal dependencies As CacheDependency, Optional ByVal extra As String = "")
        Save(Of Dictionary(Of String, ReferenceDataList))(MakeCacheKey(CacheKeys.ReferenceData, extra), value, dependencies)
    End Sub

    Public Shared Sub InsertReferenceData(ByVal value As Dictionary(Of String, ReferenceDataList), ByVal dependencies As CacheDependency, ByVal absoluteExpiration As DateTime, _
            ByVal slidingExpiration As TimeSpan, Optional ByVal extra As String = "")
        Save(Of Dictionary(Of String, ReferenceDataList))(MakeCacheKey(CacheKeys.ReferenceData, extra), value, dependencies, absoluteExpiration, slidingExpiration)
    End Sub

    Public Shared Sub InsertReferenceData(ByVal value As Dictionary(Of String, ReferenceDataList), ByVal dependencies As CacheDependency, ByVal absoluteExpiration As DateTime, _
            ByVal slidingExpiration As TimeSpan, ByVal priority As CacheItemPriority, _
            ByVal onRemoveCallback As CacheItemRemovedCallback, Optional ByVal extra As String = "")
        Save(Of Dictionary(Of String, ReferenceDataList))(MakeCacheKey(CacheKeys.ReferenceData, extra), value, dependencies, absoluteExpiration, slidingExpiration, priority, onRemoveCallback)
    End Sub

#End Region

#Region "ListData"

    ''' <summary>
    ''' Keyed by ReferenceDataService.ReferenceCacheKey. Add-if-absent: returns the cached dictionary, or
    ''' Nothing when value was stored.
    ''' </summary>
    Public Shared Function AddListData(ByVal value As Dictionary(Of ReferenceDataService.ReferenceCacheKey, DataSet), ByVal dependencies As CacheDependency, _
                                                   ByVal absoluteExpiration As DateTime, ByVal slidingExpiration As TimeSpan, _
                                                   ByVal priority As CacheItemPriority, ByVal onRemoveCallback As CacheItemRemovedCallback, Optional ByVal extra As String = "") As Dictionary(Of ReferenceDataService.ReferenceCacheKey, DataSet)
        ' The key is ListData#extra, separate from ReferenceData#extra, so storing or removing one
        ' kind leaves the other untouched.
        Return Ensure(Of Dictionary(Of ReferenceDataService.ReferenceCacheKey, DataSet))(MakeCacheKey(CacheKeys.ListData, extra), value, dependencies, absoluteExpiration, slidingExpiration, priority, onRemoveCallback)
    End Function

    ''' <summary>
    ''' The dictionary key type is ReferenceDataService.ReferenceCacheKey, and a hit is cast back to
    ''' exactly that dictionary type.
    ''' </summary>
    Public Shared Function GetListData(Optional ByVal extra As String = "") As Dictionary(Of ReferenceDataService.ReferenceCacheKey, DataSet)
        Return Retrieve(Of Dictionary(Of ReferenceDataService.ReferenceCacheKey, DataSet))(MakeCacheKey(CacheKeys.ListData, extra))
    End Function

    ''' <summary>
    ''' Returns the removed dictionary, or Nothing when ListData#extra held nothing.
    ''' </summary>
    Public Shared Function RemoveListData(Optional ByVal extra As String = "") As Dictionary(Of ReferenceDataService.ReferenceCacheKey, DataSet)
        Dim key = MakeCacheKey(CacheKeys.ListData, extra)
        SendClearCacheMessageToServerManager(key)
        Return Delete(Of Dictionary(Of ReferenceDataService.ReferenceCacheKey, DataSet))(key)
    End Function

    ''' <summary>
    ''' Overwrites the list-data dictionary with no dependency or expiry.
    ''' </summary>
    Public Shared Sub InsertListData(ByVal value As Dictionary(Of ReferenceDataService.ReferenceCacheKey, DataSet), Optional ByVal extra As String = "")
        Save(Of Dictionary(Of ReferenceDataService.ReferenceCacheKey, DataSet))(MakeCacheKey(CacheKeys.ListData, extra), value)
    End Sub

    Public Shared Sub InsertListData(ByVal value As Dictionary(Of ReferenceDataService.ReferenceCacheKey, DataSet), ByVal dependencies As CacheDependency, Optional ByVal extra As String = "")
        Save(Of Dictionary(Of ReferenceDataService.ReferenceCacheKey, DataSet))(MakeCacheKey(CacheKeys.ListData, extra), value, dependencies)
    End Sub

    Public Shared Sub InsertListData(ByVal value As Dictionary(Of ReferenceDataService.ReferenceCacheKey, DataSet), ByVal dependencies As CacheDependency, ByVal absoluteExpiration As DateTime, _
            ByVal slidingExpiration As TimeSpan, Optional ByVal extra As String = "")
        Save(Of Dictionary(Of ReferenceDataService.ReferenceCacheKey, DataSet))(MakeCacheKey(CacheKeys.ListData, extra), value, dependencies, absoluteExpiration, slidingExpiration)
    End Sub

    Public Shared Sub InsertListData(ByVal value As Dictionary(Of ReferenceDataService.ReferenceCacheKey, DataSet), ByVal dependencies As CacheDependency, ByVal absoluteExpiration As DateTime, _
            ByVal slidingExpiration As TimeSpan, ByVal priority As CacheItemPriority, _
            ByVal onRemoveCallback As CacheItemRemovedCallback, Optional ByVal extra As String = "")
        Save(Of Dictionary(Of ReferenceDataService.ReferenceCacheKey, DataSet))(MakeCacheKey(CacheKeys.ListData, extra), value, dependencies, absoluteExpiration, slidingExpiration, priority, onRemoveCallback)
    End Sub

#End Region

#Region "EntityZones"

    ''' <summary>
    ''' Caches a dictionary from Long to EntityZoneList. When one is already cached under
    ''' EntityZones#extra, that dictionary is returned and value is not stored.
    ''' </summary>
    Public Shared Function AddEntityZones(ByVal value As Dictionary(Of Long, EntityZoneList), ByVal dependencies As CacheDependency, _
                                                   ByVal absoluteExpiration As DateTime, ByVal slidingExpiration As TimeSpan, _
                                                   ByVal priority As CacheItemPriority, ByVal onRemoveCallback As CacheItemRemovedCallback, Optional ByVal extra As String = "") As Dictionary(Of Long, EntityZoneList)
        Return Ensure(Of Dictionary(Of Long, EntityZoneList))(MakeCacheKey(CacheKeys.EntityZones, extra), value, dependencies, absoluteExpiration, slidingExpiration, priority, onRemoveCallback)
    End Function

    ''' <summary>
    ''' Returns Nothing on a miss, expiry or eviction.
    ''' </summary>
    Public Shared Function GetEntityZones(Optional ByVal extra As String = "") As Dictionary(Of Long, EntityZoneList)
        Return Retrieve(Of Dictionary(Of Long, EntityZoneList))(MakeCacheKey(CacheKeys.EntityZones, extra))
    End Function

    ''' <summary>
    ''' Returns the removed dictionary or Nothing. EntityRecipeZones#extra is a different key and
    ''' stays cached.
    ''' </summary>
    Public Shared Function RemoveEntityZones(Optional ByVal extra As String = "") As Dictionary(Of Long, EntityZoneList)
        Dim key = MakeCacheKey(CacheKeys.EntityZones, extra)
        SendClearCacheMessageToServerManager(key)
        Return Delete(Of Dictionary(Of Long, EntityZoneList))(key)
    End Function

    ''' <summary>
    ''' Overwrites EntityZones#extra with no dependency or expiry.
    ''' </summary>
    Public Shared Sub InsertEntityZones(ByVal value As Dictionary(Of Long, EntityZoneList), Optional ByVal extra As String = "")
        Save(Of Dictionary(Of Long, EntityZoneList))(MakeCacheKey(CacheKeys.EntityZones, extra), value)
    End Sub

    Public Shared Sub InsertEntityZones(ByVal value As Dictionary(Of Long, EntityZoneList), ByVal dependencies As CacheDependency, Optional ByVal extra As String = "")
        Save(Of Dictionary(Of Long, EntityZoneList))(MakeCacheKey(CacheKeys.EntityZones, extra), value, dependencies)
    End Sub

    Public Shared Sub InsertEntityZones(ByVal value As Dictionary(Of Long, EntityZoneList), ByVal dependencies As CacheDependency, ByVal absoluteExpiration As DateTime, _
            ByVal slidingExpiration As TimeSpan, Optional ByVal extra As String = "")
        Save(Of Dictionary(Of Long, EntityZoneList))(MakeCacheKey(CacheKeys.EntityZones, extra), value, dependencies, absoluteExpiration, slidingExpiration)
    End Sub

    Public Shared Sub InsertEntityZones(ByVal value As Dictionary(Of Long, EntityZoneList), ByVal dependencies As CacheDependency, ByVal absoluteExpiration As DateTime, _
            ByVal slidingExpiration As TimeSpan, ByVal priority As CacheItemPriority, _
            ByVal onRemoveCallback As CacheItemRemovedCallback, Optional ByVal extra As String = "")
        Save(Of Dictionary(Of Long, EntityZoneList))(MakeCacheKey(CacheKeys.EntityZones, extra), value, dependencies, absoluteExpiration, slidingExpiration, priority, onRemoveCallback)
    End Sub

#End Region

#Region "Entity"

    ''' <summary>
    ''' One Entity per key, so extra is what tells entities apart; with the default, every caller
    ''' shares the single key Entity#. Returns the cached Entity, or Nothing if value was stored.
    ''' </summary>
    Public Shared Function AddEntity(ByVal value As Entity, ByVal dependencies As CacheDependency, _
                                                    ByVal absoluteExpiration As DateTime, ByVal slidingExpiration As TimeSpan, _
                                                    ByVal priority As CacheItemPriority, ByVal onRemoveCallback As CacheItemRemovedCallback, Optional ByVal extra As String = "") As Entity
        Return Ensure(Of Entity)(MakeCacheKey(CacheKeys.Entity, extra), value, dependencies, absoluteExpiration, slidingExpiration, priority, onRemoveCallback)
    End Function

    ''' <summary>
    ''' Casts the cached object back to Entity, giving Nothing on a miss.
    ''' </summary>
    Public Shared Function GetEntity(Optional ByVal extra As String = "") As Entity
        Return Retrieve(Of Entity)(MakeCacheKey(CacheKeys.Entity, extra))
    End Function

    ''' <summary>
    ''' Removes only Entity#extra. Its key cannot clash with EntityAndStatus# keys, because the
    ''' first '#' ends the kind name.
    ''' </summary>
    Public Shared Function RemoveEntity(Optional ByVal extra As String = "") As Entity
        Dim key = MakeCacheKey(CacheKeys.Entity, extra)
        SendClearCacheMessageToServerManager(key)
        Return Delete(Of Entity)(key)
    End Function
    ''' <summary>
    ''' Overwrites Entity#extra with no dependency or expiry.
    ''' </summary>
    Public Shared Sub InsertEntity(ByVal value As Entity, Optional ByVal extra As String = "")
        Save(Of Entity)(MakeCacheKey(CacheKeys.Entity, extra), value)
    End Sub

    Public Shared Sub InsertEntity(ByVal value As Entity, ByVal dependencies As CacheDependency, Optional ByVal extra As String = "")
        Save(Of Entity)(MakeCacheKey(CacheKeys.Entity, extra), value, dependencies)
    End Sub

    Public Shared Sub InsertEntity(ByVal value As Entity, ByVal dependencies As CacheDependency, ByVal absoluteExpiration As DateTime, _
            ByVal slidingExpiration As TimeSpan, Optional ByVal extra As String = "")
        Save(Of Entity)(MakeCacheKey(CacheKeys.Entity, extra), value, dependencies, absoluteExpiration, slidingExpiration)
    End Sub

    Public Shared Sub InsertEntity(ByVal value As Entity, ByVal dependencies As CacheDependency, ByVal absoluteExpiration As DateTime, _
            ByVal slidingExpiration As TimeSpan, ByVal priority As CacheItemPriority, _
            ByVal onRemoveCallback As CacheItemRemovedCallback, Optional ByVal extra As String = "")
        Save(Of Entity)(MakeCacheKey(CacheKeys.Entity, extra), value, dependencies, absoluteExpiration, slidingExpiration, priority, onRemoveCallback)
    End Sub

#End Region

#Region "EntityAndStatus"

    ''' <summary>
    ''' The stored type is the interface IDictionary, so any implementation can be cached. Retrieve
    ''' casts back to the interface, and the concrete object comes back as it was stored.
    ''' </summary>
    Public Shared Function AddEntityAndStatus(ByVal value As IDictionary(Of Long, EntityAndStatus), ByVal dependencies As CacheDependency, _
                                                    ByVal absoluteExpiration As DateTime, ByVal slidingExpiration As TimeSpan, _
                                                    ByVal priority As CacheItemPriority, ByVal onRemoveCallback As CacheItemRemovedCallback, Optional ByVal extra As String = "") As IDictionary(Of Long, EntityAndStatus)
        Return Ensure(Of IDictionary(Of Long, EntityAndStatus))(MakeCacheKey(CacheKeys.EntityAndStatus, extra), value, dependencies, absoluteExpiration, slidingExpiration, priority, onRemoveCallback)
    End Function

    ''' <summary>
    ''' Returns Nothing on a miss, expiry or eviction.
    ''' </summary>
    Public Shared Function GetEntityAndStatus(Optional ByVal extra As String = "") As IDictionary(Of Long, EntityAndStatus)
        Return Retrieve(Of IDictionary(Of Long, EntityAndStatus))(MakeCacheKey(CacheKeys.EntityAndStatus, extra))
    End Function

    ''' <summary>
    ''' Returns the removed dictionary, or Nothing.
    ''' </summary>
    Public Shared Function RemoveEntityAndStatus(Optional ByVal extra As String = "") As IDictionary(Of Long, EntityAndStatus)
        Dim key = MakeCacheKey(CacheKeys.EntityAndStatus, extra)
        SendClearCacheMessageToServerManager(key)
        Return Delete(Of IDictionary(Of Long, EntityAndStatus))(key)
    End Function

    ''' <summary>
    ''' Overwrites EntityAndStatus#extra with no dependency or expiry.
    ''' </summary>
    Public Shared Sub InsertEntityAndStatus(ByVal value As IDictionary(Of Long, EntityAndStatus), Optional ByVal extra As String = "")
        Save(Of IDictionary(Of Long, EntityAndStatus))(MakeCacheKey(CacheKeys.EntityAndStatus, extra), value)
    End Sub

    Public Shared Sub InsertEntityAndStatus(ByVal value As IDictionary(Of Long, EntityAndStatus), ByVal dependencies As CacheDependency, Optional ByVal extra As String = "")
        Save(Of IDictionary(Of Long, EntityAndStatus))(MakeCacheKey(CacheKeys.EntityAndStatus, extra), value, dependencies)
    End Sub

    Public Shared Sub InsertEntityAndStatus(ByVal value As IDictionary(Of Long, EntityAndStatus), ByVal dependencies As CacheDependency, ByVal absoluteExpiration As DateTime, _
            ByVal slidingExpiration As TimeSpan, Optional ByVal extra As String = "")
        Save(Of IDictionary(Of Long, EntityAndStatus))(MakeCacheKey(CacheKeys.EntityAndStatus, extra), value, dependencies, absoluteExpiration, slidingExpiration)
    End Sub

    Public Shared Sub InsertEntityAndStatus(ByVal value As IDictionary(Of Long, EntityAndStatus), ByVal dependencies As CacheDependency, ByVal absoluteExpiration As DateTime, _
            ByVal slidingExpiration As TimeSpan, ByVal priority As CacheItemPriority, _
            ByVal onRemoveCallback As CacheItemRemovedCallback, Optional ByVal extra As String = "")
        Save(Of IDictionary(Of Long, EntityAndStatus))(MakeCacheKey(CacheKeys.EntityAndStatus, extra), value, dependencies, absoluteExpiration, slidingExpiration, priority, onRemoveCallback)
    End Sub

#End Region

#Region "SystemDefaultCulture"

    ''' <summary>
    ''' Caches a single string under SystemDefaultCulture#extra. It returns Nothing when value was
    ''' stored, or the string already cached.
    ''' </summary>
    Public Shared Function AddSystemDefaultCulture(ByVal value As String, ByVal dependencies As CacheDependency, _
                                                    ByVal absoluteExpiration As DateTime, ByVal slidingExpiration As TimeSpan, _
                                                    ByVal priority As CacheItemPriority, ByVal onRemoveCallback As CacheItemRemovedCallback, Optional ByVal extra As String = "") As String
        Return Ensure(Of String)(MakeCacheKey(CacheKeys.SystemDefaultCulture, extra), value, dependencies, absoluteExpiration, slidingExpiration, priority, onRemoveCallback)
    End Function

    ''' <summary>
    ''' Returns Nothing rather than an empty string on a miss.
    ''' </summary>
    Public Shared Function GetSystemDefaultCulture(Optional ByVal extra As String = "") As String
        Return Retrieve(Of String)(MakeCacheKey(CacheKeys.SystemDefaultCulture, extra))
    End Function

    ''' <summary>
    ''' Returns the string that was cached, or Nothing.
    ''' </summary>
    Public Shared Function RemoveSystemDefaultCulture(Optional ByVal extra As String = "") As String
        Dim key = MakeCacheKey(CacheKeys.SystemDefaultCulture, extra)
        SendClearCacheMessageToServerManager(key)
        Return Delete(Of String)(key)
    End Function

    ''' <summary>
    ''' Overwrites the string; a Nothing value is rejected by the cache with an
    ''' ArgumentNullException.
    ''' </summary>
    Public Shared Sub InsertSystemDefaultCulture(ByVal value As String, Optional ByVal extra As String = "")
        Save(Of String)(MakeCacheKey(CacheKeys.SystemDefaultCulture, extra), value)
    End Sub

    Public Shared Sub InsertSystemDefaultCulture(ByVal value As String, ByVal dependencies As CacheDependency, Optional ByVal extra As String = "")
        Save(Of String)(MakeCacheKey(CacheKeys.SystemDefaultCulture, extra), value, dependencies)
    End Sub

    Public Shared Sub InsertSystemDefaultCulture(ByVal value As String, ByVal dependencies As CacheDependency, ByVal absoluteExpiration As DateTime, _
            ByVal slidingExpiration As TimeSpan, Optional ByVal extra As String = "")
        Save(Of String)(MakeCacheKey(CacheKeys.SystemDefaultCulture, extra), value, dependencies, absoluteExpiration, slidingExpiration)
    End Sub

    Public Shared Sub InsertSystemDefaultCulture(ByVal value As String, ByVal dependencies As CacheDependency, ByVal absoluteExpiration As DateTime, _
            ByVal slidingExpiration As TimeSpan, ByVal priority As CacheItemPriority, _
            ByVal onRemoveCallback As CacheItemRemovedCallback, Optional ByVal extra As String = "")
        Save(Of String)(MakeCacheKey(CacheKeys.SystemDefaultCulture, extra), value, dependencies, absoluteExpiration, slidingExpiration, priority, onRemoveCallback)
    End Sub

#End Region

#Region "EntityRecipeZones"

    ''' <summary>
    ''' Caches a dictionary from Long to a List of Integer. It returns the already-cached dictionary
    ''' when EntityRecipeZones#extra is taken, otherwise Nothing.
    ''' </summary>
    Public Shared Function AddEntityRecipeZones(ByVal value As IDictionary(Of Long, List(Of Integer)), ByVal dependencies As CacheDependency, _
                                                    ByVal absoluteExpiration As DateTime, ByVal slidingExpiration As TimeSpan, _
                                                    ByVal priority As CacheItemPriority, ByVal onRemoveCallback As CacheItemRemovedCallback, Optional ByVal extra As String = "") As IDictionary(Of Long, List(Of Integer))
        Return Ensure(Of IDictionary(Of Long, List(Of Integer)))(MakeCacheKey(CacheKeys.EntityRecipeZones, extra), value, dependencies, absoluteExpiration, slidingExpiration, priority, onRemoveCallback)
    End Function

    ''' <summary>
    ''' Casts back to IDictionary(Of Long, List(Of Integer)), giving Nothing on a miss.
    ''' </summary>
    Public Shared Function GetEntityRecipeZones(Optional ByVal extra As String = "") As IDictionary(Of Long, List(Of Integer))
        Return Retrieve(Of IDictionary(Of Long, List(Of Integer)))(MakeCacheKey(CacheKeys.EntityRecipeZones, extra))
    End Function

    ''' <summary>
    ''' Returns the removed dictionary or Nothing. EntityZones#extra is unaffected.
    ''' </summary>
    Public Shared Function RemoveEntityRecipeZones(Optional ByVal extra As String = "") As IDictionary(Of Long, List(Of Integer))
        Dim key = MakeCacheKey(CacheKeys.EntityRecipeZones, extra)
        SendClearCacheMessageToServerManager(key)
        Return Delete(Of IDictionary(Of Long, List(Of Integer)))(key)
    End Function

    ''' <summary>
    ''' Overwrites EntityRecipeZones#extra with no dependency or expiry.
    ''' </summary>
    Public Shared Sub InsertEntityRecipeZones(ByVal value As IDictionary(Of Long, List(Of Integer)), Optional ByVal extra As String = "")
        Save(Of IDictionary(Of Long, List(Of Integer)))(MakeCacheKey(CacheKeys.EntityRecipeZones, extra), value)
    End Sub

    Public Shared Sub InsertEntityRecipeZones(ByVal value As IDictionary(Of Long, List(Of Integer)), ByVal dependencies As CacheDependency, Optional ByVal extra As String = "")
        Save(Of IDictionary(Of Long, List(Of Integer)))(MakeCacheKey(CacheKeys.EntityRecipeZones, extra), value, dependencies)
    End Sub

    Public Shared Sub InsertEntityRecipeZones(ByVal value As IDictionary(Of Long, List(Of Integer)), ByVal dependencies As CacheDependency, ByVal absoluteExpiration As DateTime, _
            ByVal slidingExpiration As TimeSpan, Optional ByVal extra As String = "")
        Save(Of IDictionary(Of Long, List(Of Integer)))(MakeCacheKey(CacheKeys.EntityRecipeZones, extra), value, dependencies, absoluteExpiration, slidingExpiration)
    End Sub

    Public Shared Sub InsertEntityRecipeZones(ByVal value As IDictionary(Of Long, List(Of Integer)), ByVal dependencies As CacheDependency, ByVal absoluteExpiration As DateTime, _
            ByVal slidingExpiration As TimeSpan, ByVal priority As CacheItemPriority, _
            ByVal onRemoveCallback As CacheItemRemovedCallback, Optional ByVal extra As String = "")
        Save(Of IDictionary(Of Long, List(Of Integer)))(MakeCacheKey(CacheKeys.EntityRecipeZones, extra), value, dependencies, absoluteExpiration, slidingExpiration, priority, onRemoveCallback)
    End Sub

#End Region

#End Region


#Region " Private Methods "

    ''' <summary>
    ''' Joins the member name and extra with '#': MakeCacheKey(CacheKeys.EntityZones, "12") gives
    ''' "EntityZones#12". String.Format renders a Nothing extra as empty text, so Nothing and the
    ''' omitted default map to the same key. extra is used verbatim, so "12" and " 12" are different
    ''' keys.
    ''' </summary>
    Private Shared Function MakeCacheKey(ByVal key As ServiceCache.CacheKeys, ByVal extra As String) As String
        Return String.Format("{0}#{1}", key, extra)
    End Function

    ''' <summary>
    ''' Double-checked creation. The first, unlocked test keeps every later call lock-free, and the
    ''' second test inside the lock stops two threads that both saw Nothing from each constructing a
    ''' runtime.
    ''' </summary>
    Private Shared Sub EnsureHttpRuntime()
        If _httpRuntime Is Nothing Then
            Try
                ' Monitor.Exit sits in Finally, so the lock is released even if the HttpRuntime
                ' constructor throws. In that case _httpRuntime stays Nothing and the next call
                ' tries again.
                Monitor.Enter(_lock)
                If _httpRuntime Is Nothing Then
                    _httpRuntime = New HttpRuntime()
                End If
            Finally
                Monitor.Exit(_lock)
            End Try
        End If
    End Sub

#Region "Raise Queue"
    ''' <param name="key">Either the full key or the key components</param>
    Private Shared Sub SendClearCacheMessageToServerManager(ByVal key As String)
        Return
    End Sub

#End Region

#Region "Cache Wrapper"

    ''' <summary>
    ''' Maps directly to Cache.Add, which stores value only when the key is absent. Otherwise it
    ''' returns the existing item without replacing it or changing its expiry, and the result is
    ''' Nothing after a successful add. The CType to T holds because each public caller pairs one
    ''' key prefix with one type.
    ''' </summary>
    Private Shared Function Ensure(Of T)(ByVal key As String, ByVal value As T, _
                                          ByVal dependencies As CacheDependency, _
                                          ByVal absoluteExpiration As DateTime, _
                                          ByVal slidingExpiration As TimeSpan, _
                                          ByVal priority As CacheItemPriority, _
                                          ByVal onRemoveCallback As CacheItemRemovedCallback) As T
        Return CType(Cache.Add(key, value, dependencies, absoluteExpiration, slidingExpiration, priority, onRemoveCallback), T)
    End Function

    ''' <summary>
    ''' Cache.Get yields Nothing for a missing or expired key, and CType of Nothing to a reference
    ''' type T is Nothing, so a miss surfaces as Nothing without an exception.
    ''' </summary>
    Private Shared Function Retrieve(Of T)(ByVal key As String) As T
        Return CType(Cache.Get(key), T)
    End Function

    ''' <summary>
    ''' Each Save overload maps onto the Cache.Insert overload taking the same arguments. Insert
    ''' replaces any existing entry and fires that entry's removal callback. T only constrains the
    ''' value's type at compile time.
    ''' </summary>
    Private Shared Sub Save(Of T)(ByVal key As String, ByVal value As T)
        Cache.Insert(key, value)
    End Sub

    Private Shared Sub Save(Of T)(ByVal key As String, ByVal value As T, ByVal dependencies As CacheDependency)
        Cache.Insert(key, value, dependencies)
    End Sub

    Private Shared Sub Save(Of T)(ByVal key As String, ByVal value As T, ByVal dependencies As CacheDependency, ByVal absoluteExpiration As DateTime, ByVal slidingExpiration As TimeSpan)
        Cache.Insert(key, value, dependencies, absoluteExpiration, slidingExpiration)
    End Sub

    Private Shared Sub Save(Of T)(ByVal key As String, ByVal value As T, ByVal dependencies As CacheDependency, ByVal absoluteExpiration As DateTime, ByVal slidingExpiration As TimeSpan, ByVal priority As CacheItemPriority, ByVal onRemoveCallback As CacheItemRemovedCallback)
        Cache.Insert(key, value, dependencies, absoluteExpiration, slidingExpiration, priority, onRemoveCallback)
    End Sub

    ''' <summary>
    ''' Cache.Remove returns the removed object, or Nothing when the key was absent, and CType
    ''' passes that through as T.
    ''' </summary>
    Private Shared Function Delete(Of T)(ByVal key As String) As T
        Return CType(Cache.Remove(key), T)
    End Function

    ''' <summary>
    ''' clear all the caches; likely used by testing
    ''' </summary>
    ''' <remarks>
    ''' Use with caution
    ''' </remarks>
    Public Shared Sub ClearAll(Optional ByVal addToQueue As Boolean = True)
        ' Enumerates the whole application cache, not only keys made by MakeCacheKey. Every item
        ' any code placed in HttpRuntime.Cache is therefore removed, and each removal fires that
        ' item's callback.
        Dim enm As IDictionaryEnumerator = Cache.GetEnumerator()
        While (enm.MoveNext())
            Cache.Remove(enm.Key.ToString())
        End While
        ' ClearCache calls this with False, so a clear that starts there does not reach
        ' SendClearCacheMessageToServerManager again. Here a Nothing key is passed, which
        ' ClearCache treats as "clear everything".
        If (addToQueue) Then
            SendClearCacheMessageToServerManager(Nothing)
        End If
    End Sub

    ''' <summary>
    ''' Removes an Object from the cache.
    ''' </summary>
    ''' <param name="cacheKey">The key of the cache item.</param>
    Friend Shared Sub ClearCache(ByVal cacheKey As String)
        ' Nothing or empty means clear everything, matching the Nothing key that ClearAll sends.
        ' Any other string is removed as a raw key, so callers must pass a full key such as
        ' "Currencies#3", not just a kind name.
        If String.IsNullOrEmpty(cacheKey) Then
            'Clear All
            ClearAll(False)
        Else
            Cache.Remove(cacheKey)
        End If
    End Sub

#End Region

#End Region

End Class
