' Holds one labour-hours import row: entity, employee and job IDs, employee, store and job text,
' pay rate, hours type, three start/end time pairs, an authorised flag and two costs. An instance
' can be built from explicit values, from the current row of an IDataReader, from a dictionary, or
' by copying another instance through its property setters. Every setter clears the cached Items
' dictionary, and Items rebuilds it lazily from the fields. ToString reads its values back through
' Items. PropertyInformation lists the properties by reflection for reader-based data binding, and
' Empty supplies one shared instance filled with sentinel values.
Imports Brinofen.Common.Domain
Imports RENVATEC
Imports RENVATEC.Utilities
Imports System.Reflection
Imports System.ComponentModel
Imports System.Text
Imports System.Configuration

Namespace Labour
''' <summary>
''' LabourHoursImport class definition.
''' </summary>
<Serializable()> _
Public Class LabourHoursImport
    Inherits EntityBase

#Region "Fields, Properties & Methods"

#Region "Fields"

#End Region


#Region "Properties"

    Public Overridable Property EntityID() As Nullable(Of Long)
        Get
            Return _entityID
        End Get
        Set(ByVal value As Nullable(Of Long))
            ' A lifted <> on Nullable(Of Long) yields Nothing when either side has no value, and
            ' If treats Nothing as False. The first two clauses let a value replace an empty
            ' field and Nothing clear a set one. EmployeeID and JobID work the same way.
            If (Not _entityID.HasValue AndAlso value.HasValue) OrElse (_entityID.HasValue AndAlso Not value.HasValue) OrElse _entityID <> value Then
                _entityID = value
                OnPropertyChanged("EntityID")
            End If
            ' Cleared on every set, even when the value did not change, so the next read of Items
            ' rebuilds the dictionary from the current fields. Without this, Items and ToString
            ' would keep showing the values from before the change. Every other setter clears it
            ' the same way.
            _items = Nothing
        End Set
    End Property

    Public Overridable Property EmployeeID() As Nullable(Of Long)
        Get
            Return _employeeID
        End Get
        Set(ByVal value As Nullable(Of Long))
            If (Not _employeeID.HasValue AndAlso value.HasValue) OrElse (_employeeID.HasValue AndAlso Not value.HasValue) OrElse _employeeID <> value Then
                _employeeID = value
                OnPropertyChanged("EmployeeID")
            End If
            _items = Nothing
        End Set
    End Property

    Public Overridable Property JobID() As Nullable(Of Long)
        Get
            Return _jobID
        End Get
        Set(ByVal value As Nullable(Of Long))
            If (Not _jobID.HasValue AndAlso value.HasValue) OrElse (_jobID.HasValue AndAlso Not value.HasValue) OrElse _jobID <> value Then
                _jobID = value
                OnPropertyChanged("JobID")
            End If
            _items = Nothing
        End Set
    End Property

    Public Overridable Property EmployeeNumber() As String
        Get
            Return _employeeNumber
        End Get
        Set(ByVal value As String)
            ' VB string comparison treats Nothing and "" as equal. For example, if the field holds
            ' Nothing and "" is assigned, the test is False, so the field stays Nothing and no
            ' change is raised. StoreNumber, Job and HoursType behave the same way.
            If _employeeNumber <> value Then
                _employeeNumber = value
                OnPropertyChanged("EmployeeNumber")
            End If
            _items = Nothing
        End Set
    End Property

    Public Overridable Property StoreNumber() As String
        Get
            Return _storeNumber
        End Get
        Set(ByVal value As String)
            If _storeNumber <> value Then
                _storeNumber = value
                OnPropertyChanged("StoreNumber")
            End If
            _items = Nothing
        End Set
    End Property

    Public Overridable Property Job() As String
        Get
            Return _job
        End Get
        Set(ByVal value As String)
            If _job <> value Then
                _job = value
                OnPropertyChanged("Job")
            End If
            _items = Nothing
        End Set
    End Property

    ''' <summary>
    ''' Decimal equality ignores scale. Assigning 1.00 over a stored 1.0 fails this test, so the
    ''' field keeps its old scale and no change is raised.
    ''' </summary>
    Public Overridable Property PayRate() As Decimal
        Get
            Return _payRate
        End Get
        Set(ByVal value As Decimal)
            If _payRate <> value Then
                _payRate = value
                OnPropertyChanged("PayRate")
            End If
            _items = Nothing
        End Set
    End Property

    Public Overridable Property HoursType() As String
        Get
            Return _hoursType
        End Get
        Set(ByVal value As String)
            If _hoursType <> value Then
                _hoursType = value
                OnPropertyChanged("HoursType")
            End If
            _items = Nothing
        End Set
    End Property

    ''' <summary>
    ''' DateTime inequality compares ticks only and ignores Kind. A UTC and a local value with the
    ''' same ticks therefore count as equal, and the stored Kind is kept. The same holds for the
    ''' other five time properties.
    ''' </summary>
    Public Overridable Property ActualStartTime() As DateTime
        Get
            Return _actualStartTime
        End Get
        Set(ByVal value As DateTime)
            If _actualStartTime <> value Then
                _actualStartTime = value
                OnPropertyChanged("ActualStartTime")
            End If
            _items = Nothing
        End Set
    End Property

    Public Overridable Property ActualEndTime() As DateTime
        Get
            Return _actualEndTime
        End Get
        Set(ByVal value As DateTime)
            If _actualEndTime <> value Then
                _actualEndTime = value
                OnPropertyChanged("ActualEndTime")
            End If
            _items = Nothing
        End Set
    End Property

    Public Overridable Property RostStartTime() As DateTime
        Get
            Return _rostStartTime
        End Get
        Set(ByVal value As DateTime)
            If _rostStartTime <> value Then
                _rostStartTime = value
                OnPropertyChanged("RostStartTime")
            End If
            _items = Nothing
        End Set
    End Property

    Public Overridable Property RostEndTime() As DateTime
        Get
            Return _rostEndTime
        End Get
        Set(ByVal value As DateTime)
            If _rostEndTime <> value Then
                _rostEndTime = value
                OnPropertyChanged("RostEndTime")
            End If
            _items = Nothing
        End Set
    End Property

    Public Overridable Property PayStartTime() As DateTime
        Get
            Return _payStartTime
        End Get
        Set(ByVal value As DateTime)
            If _payStartTime <> value Then
                _payStartTime = value
                OnPropertyChanged("PayStartTime")
            End If
            _items = Nothing
        End Set
    End Property

    Public Overridable Property PayEndTime() As DateTime
        Get
            Return _payEndTime
        End Get
        Set(ByVal value As DateTime)
            If _payEndTime <> value Then
                _payEndTime = value
                OnPropertyChanged("PayEndTime")
            End If
            _items = Nothing
        End Set
    End Property

    Public Overridable Property Authorised() As Boolean
        Get
            Return _authorised
        End Get
        Set(ByVal value As Boolean)
            If _authorised <> value Then
                _authorised = value
                OnPropertyChanged("Authorised")
            End If
            _items = Nothing
        End Set
    End Property

    ''' <summary>
    ''' Double NaN is never equal to itself, so assigning NaN over a stored NaN still passes this
    ''' test and raises a change each time. RostCost behaves the same way.
    ''' </summary>
    Public Overridable Property ActualCost() As Double
        Get
            Return _actualCost
        End Get
        Set(ByVal value As Double)
            If _actualCost <> value Then
                _actualCost = value
                OnPropertyChanged("ActualCost")
            End If
            _items = Nothing
        End Set
    End Property

    Public Overridable Property RostCost() As Double
        Get
            Return _rostCost
        End Get
        Set(ByVal value As Double)
            If _rostCost <> value Then
                _rostCost = value
                OnPropertyChanged("RostCost")
            End If
            _items = Nothing
        End Set
    End Property

#End Region


#Region "Methods"

#Region "Private"

#End Region

#End Region

#End Region


#Region "Constructor"
    ''' <summary>
    ''' Default constructor.
    ''' </summary>
    Public Sub New()
        ' Leaves every field at its type default (Nothing, 0, False, DateTime.MinValue), not the
        ' sentinel values that Empty and the reader and dictionary constructors use.
        MyBase.New()
    End Sub


    ''' <summary>
    ''' Assigns the backing fields directly, so no setter runs and no change is raised. _items
    ''' starts as Nothing on a new object, so nothing needs clearing here.
    ''' </summary>
    Public Sub New(ByVal entityID As Nullable(Of Long), ByVal employeeID As Nullable(Of Long), ByVal jobID As Nullable(Of Long), ByVal employeeNumber As String, ByVal storeNumber As String, ByVal job As String, ByVal payRate As Decimal, ByVal hoursType As String, ByVal actualStartTime As DateTime, ByVal actualEndTime As DateTime, ByVal rostStartTime As DateTime, ByVal rostEndTime As DateTime, ByVal payStartTime As DateTime, ByVal payEndTime As DateTime, ByVal authorised As Boolean, ByVal actualCost As Double, ByVal rostCost As Double)
        _entityID = entityID
        _employeeID = employeeID
        _jobID = jobID
        _employeeNumber = employeeNumber
        _storeNumber = storeNumber
        _job = job
        _payRate = payRate
        _hoursType = hoursType
        _actualStartTime = actualStartTime
        _actualEndTime = actualEndTime
        _rostStartTime = rostStartTime
        _rostEndTime = rostEndTime
        _payStartTime = payStartTime
        _payEndTime = payEndTime
        _authorised = authorised
        _actualCost = actualCost
        _rostCost = rostCost
    End Sub

    ''' <summary>
    ''' Construct with a data reader.  The data reader should have all public properties
    ''' of this class available as columns on the reader.
    ''' </summary>
    Public Sub New(ByVal reader As IDataReader, Optional ByVal closeAfterRead As Boolean = True)
        ' Reads only the reader's current row and never calls Read, so the caller must have
        ' positioned the reader first. LabourHoursImportList does this in its loop and passes
        ' False so the reader stays open for the following rows. The number and time fallbacks
        ' here match the sentinels Empty assigns, but the string columns pass Nothing.
        _entityID = MxDataUtility.TryGetValueFromReader(Of Long?)(reader, "EntityID", Nothing)
        _employeeID = MxDataUtility.TryGetValueFromReader(Of Long?)(reader, "EmployeeID", Nothing)
        _jobID = MxDataUtility.TryGetValueFromReader(Of Long?)(reader, "JobID", Nothing)
        _employeeNumber = MxDataUtility.TryGetValueFromReader(Of String)(reader, "EmployeeNumber", Nothing)
        _storeNumber = MxDataUtility.TryGetValueFromReader(Of String)(reader, "StoreNumber", Nothing)
        _job = MxDataUtility.TryGetValueFromReader(Of String)(reader, "Job", Nothing)
        _payRate = MxDataUtility.TryGetValueFromReader(Of Decimal)(reader, "PayRate", Decimal.MinValue)
        _hoursType = MxDataUtility.TryGetValueFromReader(Of String)(reader, "HoursType", Nothing)
        _actualStartTime = MxDataUtility.TryGetValueFromReader(Of DateTime)(reader, "ActualStartTime", MxConstants.DATETIME_NULL)
        _actualEndTime = MxDataUtility.TryGetValueFromReader(Of DateTime)(reader, "ActualEndTime", MxConstants.DATETIME_NULL)
        _rostStartTime = MxDataUtility.TryGetValueFromReader(Of DateTime)(reader, "RostStartTime", MxConstants.DATETIME_NULL)
        _rostEndTime = MxDataUtility.TryGetValueFromReader(Of DateTime)(reader, "RostEndTime", MxConstants.DATETIME_NULL)
        _payStartTime = MxDataUtility.TryGetValueFromReader(Of DateTime)(reader, "PayStartTime", MxConstants.DATETIME_NULL)
        _payEndTime = MxDataUtility.TryGetValueFromReader(Of DateTime)(reader, "PayEndTime", MxConstants.DATETIME_NULL)
        _authorised = MxDataUtility.TryGetValueFromReader(Of Boolean)(reader, "Authorised", False)
        _actualCost = MxDataUtility.TryGetValueFromReader(Of Double)(reader, "ActualCost", Double.MinValue)
        _rostCost = MxDataUtility.TryGetValueFromReader(Of Double)(reader, "RostCost", Double.MinValue)
        ' With the default True, the reader is closed after this single row. Passing False leaves
        ' it open for the caller to read further rows.
        If closeAfterRead = True Then
            reader.Close()
        End If
    End Sub

    ''' <summary>
    ''' Construct from a dictionary object.
    ''' </summary>
    Public Sub New(ByVal dictionary As IDictionary)
        ' Attempt to fill member variables from dictionary contents (if available)
        _entityID = MxDataUtility.TryGetValueFromDictionary(Of Long?)(dictionary, "EntityID", Nothing)
        _employeeID = MxDataUtility.TryGetValueFromDictionary(Of Long?)(dictionary, "EmployeeID", Nothing)
        _jobID = MxDataUtility.TryGetValueFromDictionary(Of Long?)(dictionary, "JobID", Nothing)
        ' The string fields fall back to String.Empty here, whereas the reader constructor passes
        ' Nothing for the same columns. Because of the Nothing/"" equality in the setters,
        ' assigning either value later over the other is not seen as a change.
        _employeeNumber = MxDataUtility.TryGetValueFromDictionary(Of String)(dictionary, "EmployeeNumber", String.Empty)
        _storeNumber = MxDataUtility.TryGetValueFromDictionary(Of String)(dictionary, "StoreNumber", String.Empty)
        _job = MxDataUtility.TryGetValueFromDictionary(Of String)(dictionary, "Job", String.Empty)
        _payRate = MxDataUtility.TryGetValueFromDictionary(Of Decimal)(dictionary, "PayRate", Decimal.MinValue)
        _hoursType = MxDataUtility.TryGetValueFromDictionary(Of String)(dictionary, "HoursType", String.Empty)
        _actualStartTime = MxDataUtility.TryGetValueFromDictionary(Of DateTime)(dictionary, "ActualStartTime", MxConstants.DATETIME_NULL)
        _actualEndTime = MxDataUtility.TryGetValueFromDictionary(Of DateTime)(dictionary, "ActualEndTime", MxConstants.DATETIME_NULL)
        _rostStartTime = MxDataUtility.TryGetValueFromDictionary(Of DateTime)(dictionary, "RostStartTime", MxConstants.DATETIME_NULL)
        _rostEndTime = MxDataUtility.TryGetValueFromDictionary(Of DateTime)(dictionary, "RostEndTime", MxConstants.DATETIME_NULL)
        _payStartTime = MxDataUtility.TryGetValueFromDictionary(Of DateTime)(dictionary, "PayStartTime", MxConstants.DATETIME_NULL)
        _payEndTime = MxDataUtility.TryGetValueFromDictionary(Of DateTime)(dictionary, "PayEndTime", MxConstants.DATETIME_NULL)
        _authorised = MxDataUtility.TryGetValueFromDictionary(Of Boolean)(dictionary, "Authorised", False)
        _actualCost = MxDataUtility.TryGetValueFromDictionary(Of Double)(dictionary, "ActualCost", Double.MinValue)
        _rostCost = MxDataUtility.TryGetValueFromDictionary(Of Double)(dictionary, "RostCost", Double.MinValue)
    End Sub

    ''' <summary>
    ''' Copy constructor.  It sets each property directly (rather than through the variable), because 
    '''  the act of setting a property marks the entity as dirty (modified).
    ''' </summary>
    Public Sub New(ByVal source As LabourHoursImport)
        ' A Nothing source throws on this first member access. A source property raises a change
        ' only when it differs from this new instance's type-default field. For example, a source
        ' with Authorised = False, PayRate = 0 or EmployeeNumber = Nothing passes no setter test
        ' for those fields.
        Me.EntityID = source.EntityID
        Me.EmployeeID = source.EmployeeID
        Me.JobID = source.JobID
        Me.EmployeeNumber = source.EmployeeNumber
        Me.StoreNumber = source.StoreNumber
        Me.Job = source.Job
        Me.PayRate = source.PayRate
        Me.HoursType = source.HoursType
        Me.ActualStartTime = source.ActualStartTime
        Me.ActualEndTime = source.ActualEndTime
        Me.RostStartTime = source.RostStartTime
        Me.RostEndTime = source.RostEndTime
        Me.PayStartTime = source.PayStartTime
        Me.PayEndTime = source.PayEndTime
        Me.Authorised = source.Authorised
        Me.ActualCost = source.ActualCost
        Me.RostCost = source.RostCost
    End Sub

#End Region

#Region "Dictionary items"

    ''' <summary>
    ''' Items to appear within the dictionary.
    ''' </summary>
    <System.Xml.Serialization.XmlIgnore()> _
    Public Overrides ReadOnly Property Items() As Dictionary(Of String, Object)
        Get
            ' Built only when the cache is empty. Keys are added in the same order as the fields
            ' are declared. Values are boxed when the dictionary is built, so a Nullable with no
            ' value is stored as Nothing. Later field changes appear only because each setter
            ' resets _items.
            If _items Is Nothing Then
                _items = New Dictionary(Of String, Object)
                ' Fields
                _items.Add("EntityID", _entityID)
                _items.Add("EmployeeID", _employeeID)
                _items.Add("JobID", _jobID)
                _items.Add("EmployeeNumber", _employeeNumber)
                _items.Add("StoreNumber", _storeNumber)
                _items.Add("Job", _job)
                _items.Add("PayRate", _payRate)
                _items.Add("HoursType", _hoursType)
                _items.Add("ActualStartTime", _actualStartTime)
                _items.Add("ActualEndTime", _actualEndTime)
                _items.Add("RostStartTime", _rostStartTime)
                _items.Add("RostEndTime", _rostEndTime)
                _items.Add("PayStartTime", _payStartTime)
                _items.Add("PayEndTime", _payEndTime)
                _items.Add("Authorised", _authorised)
                _items.Add("ActualCost", _actualCost)
                _items.Add("RostCost", _rostCost)
            End If
            ' Returns the cached instance itself rather than a copy. A caller that edits it
            ' changes what ToString prints until the next setter call clears the cache.
            Return _items
        End Get

    End Property

#End Region

#Region "Empty"

    ''' <summary>
    ''' Shared fields are not part of an instance's serialized state, so each process builds its own
    ''' Empty.
    ''' </summary>
    <DebuggerBrowsable(DebuggerBrowsableState.Never)> _
    Private Shared _empty As LabourHoursImport

    ''' <summary>
    ''' Returns the same object on every call once it has been built. Any later property change on
    ''' it is seen by every caller that reads Empty.
    ''' </summary>
    Public Shared ReadOnly Property Empty() As LabourHoursImport
        Get
            If _empty Is Nothing Then
                _empty = New LabourHoursImport
                Dim tmp As LabourHoursImport
                tmp = _empty
                ' These assignments run through the setters, so they follow the same change tests.
                ' For example, the new instance's _employeeNumber is Nothing, so assigning
                ' String.Empty is not a change and the field stays Nothing. Items then holds
                ' Nothing for it, and ToString prints 'null'.
                tmp.EntityID = Nothing
                tmp.EmployeeID = Nothing
                tmp.JobID = Nothing
                tmp.EmployeeNumber = String.Empty
                tmp.StoreNumber = String.Empty
                tmp.Job = String.Empty
                tmp.PayRate = Decimal.MinValue
                tmp.HoursType = String.Empty
                tmp.ActualStartTime = MxConstants.DATETIME_NULL
                tmp.ActualEndTime = MxConstants.DATETIME_NULL
                tmp.RostStartTime = MxConstants.DATETIME_NULL
                tmp.RostEndTime = MxConstants.DATETIME_NULL
                tmp.PayStartTime = MxConstants.DATETIME_NULL
                tmp.PayEndTime = MxConstants.DATETIME_NULL
                tmp.Authorised = False
                tmp.ActualCost = Double.MinValue
                tmp.RostCost = Double.MinValue

            End If
            Return _empty
        End Get
    End Property

#End Region

#Region "ToString"
    ''' <summary>
    ''' Every value is read through Items, which rebuilds the cache if a setter has cleared it. The
    ''' binary If substitutes the text null for any value stored as Nothing. For example, EntityID =
    ''' 7 with no EmployeeID gives " EntityID='7' EmployeeID='null'". The empty format after the
    ''' colon uses each value's default ToString, so times and numbers follow the current culture.
    ''' </summary>
    Public Overrides Function ToString() As String
        Dim sb As New StringBuilder
        sb.Append("[LabourHoursImport:")
        sb.AppendFormat(" {0}='{1:}'", "EntityID", If(Items("EntityID"), "null"))
        sb.AppendFormat(" {0}='{1:}'", "EmployeeID", If(Items("EmployeeID"), "null"))
        sb.AppendFormat(" {0}='{1:}'", "JobID", If(Items("JobID"), "null"))
        sb.AppendFormat(" {0}='{1:}'", "EmployeeNumber", If(Items("EmployeeNumber"), "null"))
        sb.AppendFormat(" {0}='{1:}'", "StoreNumber", If(Items("StoreNumber"), "null"))
        sb.AppendFormat(" {0}='{1:}'", "Job", If(Items("Job"), "null"))
        sb.AppendFormat(" {0}='{1:}'", "PayRate", If(Items("PayRate"), "null"))
        sb.AppendFormat(" {0}='{1:}'", "HoursType", If(Items("HoursType"), "null"))
        sb.AppendFormat(" {0}='{1:}'", "ActualStartTime", If(Items("ActualStartTime"), "null"))
        sb.AppendFormat(" {0}='{1:}'", "ActualEndTime", If(Items("ActualEndTime"), "null"))
        sb.AppendFormat(" {0}='{1:}'", "RostStartTime", If(Items("RostStartTime"), "null"))
        sb.AppendFormat(" {0}='{1:}'", "RostEndTime", If(Items("RostEndTime"), "null"))
        sb.AppendFormat(" {0}='{1:}'", "PayStartTime", If(Items("PayStartTime"), "null"))
        sb.AppendFormat(" {0}='{1:}'", "PayEndTime", If(Items("PayEndTime"), "null"))
        sb.AppendFormat(" {0}='{1:}'", "Authorised", If(Items("Authorised"), "null"))
        sb.AppendFormat(" {0}='{1:}'", "ActualCost", If(Items("ActualCost"), "null"))
        sb.AppendFormat(" {0}='{1:}'", "RostCost", If(Items("RostCost"), "null"))
        sb.Append("]")
        Return sb.ToString
    End Function
#End Region

#Region "MxPropertyInfo"
    ''' <summary>
    ''' Builds a new collection on each call by looking up each property by name. If a property is
    ''' renamed without updating its string here, GetProperty returns Nothing, and that Nothing is
    ''' added in its place. Properties are added in the same order as the Items keys.
    ''' </summary>
    Public Shared Function PropertyInformation() As PropertyInfoCollection
        Dim result As New PropertyInfoCollection
        Dim myType As Type = GetType(LabourHoursImport)
        result.Add(myType.GetProperty("EntityID"))
        result.Add(myType.GetProperty("EmployeeID"))
        result.Add(myType.GetProperty("JobID"))
        result.Add(myType.GetProperty("EmployeeNumber"))
        result.Add(myType.GetProperty("StoreNumber"))
        result.Add(myType.GetProperty("Job"))
        result.Add(myType.GetProperty("PayRate"))
        result.Add(myType.GetProperty("HoursType"))
        result.Add(myType.GetProperty("ActualStartTime"))
        result.Add(myType.GetProperty("ActualEndTime"))
        result.Add(myType.GetProperty("RostStartTime"))
        result.Add(myType.GetProperty("RostEndTime"))
        result.Add(myType.GetProperty("PayStartTime"))
        result.Add(myType.GetProperty("PayEndTime"))
        result.Add(myType.GetProperty("Authorised"))
        result.Add(myType.GetProperty("ActualCost"))
        result.Add(myType.GetProperty("RostCost"))
        Return result
    End Function

    ''' <summary>
    ''' LabourHoursImportList.CreateReader passes this collection to MxBusinessObjectDataReader.
    ''' Changing which properties it returns changes which properties are handed to that data
    ''' reader.
    ''' </summary>
    Public Shared Function ReaderPropertyInformation() As PropertyInfoCollection
        ' Note that for this entity, there is no difference between the ReaderPropertyInfo
        '  and regular PropertyInfo. For other entities, if BA_Demo (or other sproc) does not
        '  return all columns, you can write this Q&D method so that it returns only the 
        '  properties that sproc returns.
        Return PropertyInformation()
    End Function
#End Region

#Region "Variables"

    <DebuggerBrowsable(DebuggerBrowsableState.Never)> _
    Private _entityID As Nullable(Of Long)
    <DebuggerBrowsable(DebuggerBrowsableState.Never)> _
    Private _employeeID As Nullable(Of Long)
    <DebuggerBrowsable(DebuggerBrowsableState.Never)> _
    Private _jobID As Nullable(Of Long)
    <DebuggerBrowsable(DebuggerBrowsableState.Never)> _
    Private _employeeNumber As String
    <DebuggerBrowsable(DebuggerBrowsableState.Never)> _
    Private _storeNumber As String
    <DebuggerBrowsable(DebuggerBrowsableState.Never)> _
    Private _job As String
    <DebuggerBrowsable(DebuggerBrowsableState.Never)> _
    Private _payRate As Decimal
    <DebuggerBrowsable(DebuggerBrowsableState.Never)> _
    Private _hoursType As String
    <DebuggerBrowsable(DebuggerBrowsableState.Never)> _
    Private _actualStartTime As DateTime
    <DebuggerBrowsable(DebuggerBrowsableState.Never)> _
    Private _actualEndTime As DateTime
    <DebuggerBrowsable(DebuggerBrowsableState.Never)> _
    Private _rostStartTime As DateTime
    <DebuggerBrowsable(DebuggerBrowsableState.Never)> _
    Private _rostEndTime As DateTime
    <DebuggerBrowsable(DebuggerBrowsableState.Never)> _
    Private _payStartTime As DateTime
    <DebuggerBrowsable(DebuggerBrowsableState.Never)> _
    Private _payEndTime As DateTime
    <DebuggerBrowsable(DebuggerBrowsableState.Never)> _
    Private _authorised As Boolean
    <DebuggerBrowsable(DebuggerBrowsableState.Never)> _
    Private _actualCost As Double
    <DebuggerBrowsable(DebuggerBrowsableState.Never)> _
    Private _rostCost As Double
    ''' <summary>
    ''' Lazy cache behind Items. Nothing means it must be rebuilt on the next read. It is the only
    ''' instance field that every setter touches besides its own backing field.
    ''' </summary>
    Private _items As Dictionary(Of String, Object)

#End Region

End Class
End Namespace
