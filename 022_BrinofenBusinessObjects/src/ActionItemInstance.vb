' Represents one dated occurrence of an ActionItem, with its status, text, linked order ids and
' notification flags. An instance can be built in four ways: from a parent ActionItem and a day,
' from a data reader row (which also reads the parent ActionItem from that row), from a
' dictionary, or by copying another instance. Every property setter raises a change notification
' only when the value really changes, and it also discards the cached Items dictionary, which is
' rebuilt from the backing fields on the next read. Four notification booleans are stored as bits
' of the Flags integer, and derived copies made by ActionItemFactory point back to their source
' through DerivedFrom and DerivedInstance.
Option Explicit On
Option Strict On

Imports RENVATEC.Utilities
<Serializable()> _
Public Class ActionItemInstance
    Inherits Brinofen.Common.Domain.EntityBase
    Implements IComparable(Of ActionItemInstance)

    ''' <summary>
    ''' Set by the day-based constructor and by the reader constructors; the dictionary and copy
    ''' constructors leave it Nothing. CssClass and DeliveryIsOverdue dereference it, so it must be
    ''' set before either is used.
    ''' </summary>
    Public Property ActionItem As ActionItem

    ''' <summary>
    ''' DerivedFrom and DerivedInstance are plain references, not backing-field properties, so they
    ''' trigger no notification and are absent from Items.
    ''' </summary>
    Public Property DerivedFrom As ActionItemInstance
    Public Property DerivedInstance As ActionItemInstance


    ''' <summary>
    ''' Builds a new, unsaved occurrence of parentActionItem on the day of dateForInstance.
    ''' parentActionItem and its Pattern must not be Nothing.
    ''' </summary>
    Public Sub New(parentActionItem As ActionItem, dateForInstance As DateTime)
        MyClass.New()
        Me.ActionItem = parentActionItem
        Me.ActionItemInstanceID = 0
        Me.ActionItemID = Me.ActionItem.ActionItemID
        Me.EntityID = Me.ActionItem.EntityID
        Me.Status = StatusType.Pending
        Me.ConnectedStatus = ConnectedStatusType.NotInstantiated
        ' The date part comes from dateForInstance and the time from Pattern.StartDate, and
        ' milliseconds are dropped. For example, a dateForInstance at 09:00 with a pattern
        ' starting at 17:45:10 gives the same day at 17:45:10.
        Me.ActionItemDate = New Date(dateForInstance.Year, dateForInstance.Month, dateForInstance.Day, Me.ActionItem.Pattern.StartDate.Hour, Me.ActionItem.Pattern.StartDate.Minute, Me.ActionItem.Pattern.StartDate.Second)
        ' OriginalDate starts equal to the computed date, and later each setter changes only its
        ' own field.
        Me.OriginalDate = Me.ActionItemDate
        Me.Title = Me.ActionItem.Title
        Me.Description = Me.ActionItem.Description
        Me.Notes = String.Empty
        ' The offset is copied from the parent item so that ActionItemFactory can shift a derived
        ' copy's date using the instance alone.
        Me.DerivedItemOffset = Me.ActionItem.DerivedItemOffset
        Me.TransactionSupplyOrderID = Long.MinValue
        Me.TransactionSalesOrderID = Long.MinValue
    End Sub

    ''' <summary>
    ''' The tests are checked in order: Deleted wins over everything, then completion, then
    ''' lateness, and Pending is the fallback.
    ''' </summary>
    Public ReadOnly Property CssClass As String

        Get
            If Me.ConnectedStatus = ConnectedStatusType.Deleted Then
                Return "DeletedActionItem"
            Else
                ' A derived instance counts as completed only with DerivedCompleted. For example,
                ' IsDerived True with Status Completed fails both tests and falls through to the
                ' date check.
                If ((Not Me.IsDerived AndAlso Me.Status = StatusType.Completed)) OrElse (Me.IsDerived AndAlso Me.Status = StatusType.DerivedCompleted) Then
                    Return "CompletedActionItem"
                Else
                    ' ActionItemDate is compared with local Date.Now, and DateTime comparison
                    ' ignores DateTimeKind.
                    If Me.ActionItemDate < Date.Now Then
                        Return "OverDueActionItem"
                    Else
                        ' The result holds two class names separated by a space, the second being
                        ' the enum member name of the parent's type, e.g. "PendingActionItem
                        ' Order".
                        Return "PendingActionItem " + Me.ActionItem.ActionTypeID.ToString
                    End If
                End If
            End If
        End Get

    End Property

    ''' <summary>
    ''' The cutoff is measured from the derived instance's date, so DerivedInstance must be set. For
    ''' example, with a derived date at 10:00, a 24-hour cutoff and extraHours 2, the result is True
    ''' only for a testDate after 12:00 the next day, because the comparison is strict.
    ''' </summary>
    Public Function DeliveryIsOverdue(ByVal testDate As Date, Optional extraHours As Integer = 0) As Boolean
        Return testDate > Me.DerivedInstance.ActionItemDate.AddHours(Me.ActionItem.DeliveryAcceptCutOffHours + extraHours)
    End Function


    Public Property EntityNotifiedOverdueOrder As Boolean
        Get
            ' Tests a single bit of Flags. For example, Flags 5 (1 Or 4) reads True here and for
            ' VendorNotifiedPlaced, and False for the other two.
            Return (Me.Flags And InstanceFlags.EntityNotifiedOverdueOrder) = InstanceFlags.EntityNotifiedOverdueOrder
        End Get
        Set(value As Boolean)
            ' Sets or clears only this bit and leaves the others. For example, clearing bit 1 from
            ' Flags 5 leaves 4. Each change goes through the Flags setter, so it raises a
            ' notification and invalidates Items.
            If value Then Me.Flags = Me.Flags Or InstanceFlags.EntityNotifiedOverdueOrder Else Me.Flags = Me.Flags And Not InstanceFlags.EntityNotifiedOverdueOrder
        End Set
    End Property
    Public Property VendorNotifiedNotPlaced As Boolean
        Get
            Return (Me.Flags And InstanceFlags.VendorNotifiedNotPlaced) = InstanceFlags.VendorNotifiedNotPlaced
        End Get
        Set(value As Boolean)
            If value Then Me.Flags = Me.Flags Or InstanceFlags.VendorNotifiedNotPlaced Else Me.Flags = Me.Flags And Not InstanceFlags.VendorNotifiedNotPlaced
        End Set
    End Property

    Public Property VendorNotifiedPlaced As Boolean
        Get
            Return (Me.Flags And InstanceFlags.VendorNotifiedPlaced) = InstanceFlags.VendorNotifiedPlaced
        End Get
        Set(value As Boolean)
            If value Then Me.Flags = Me.Flags Or InstanceFlags.VendorNotifiedPlaced Else Me.Flags = Me.Flags And Not InstanceFlags.VendorNotifiedPlaced
        End Set
    End Property

    Public Property VendorNotifiedNotRequired As Boolean
        Get
            Return (Me.Flags And InstanceFlags.VendorNotifiedNotRequired) = InstanceFlags.VendorNotifiedNotRequired
        End Get
        Set(value As Boolean)
            If value Then Me.Flags = Me.Flags Or InstanceFlags.VendorNotifiedNotRequired Else Me.Flags = Me.Flags And Not InstanceFlags.VendorNotifiedNotRequired
        End Set
    End Property


    ''' <summary>
    ''' Orders instances by ActionItemDate ascending, so sorting a list gives chronological order.
    ''' other must not be Nothing.
    ''' </summary>
    Public Overloads Function CompareTo(other As ActionItemInstance) As Integer Implements System.IComparable(Of BusinessObjects.ActionItemInstance).CompareTo
        Return Me.ActionItemDate.CompareTo(other.ActionItemDate)
    End Function

#Region " Member Variables "

    <DebuggerBrowsable(DebuggerBrowsableState.Never)> _
    Private _actionItemInstanceID As Integer
    <DebuggerBrowsable(DebuggerBrowsableState.Never)> _
    Private _actionItemID As Integer
    <DebuggerBrowsable(DebuggerBrowsableState.Never)> _
    Private _entityID As Long
    <DebuggerBrowsable(DebuggerBrowsableState.Never)> _
    Private _actionItemDate As Date
    <DebuggerBrowsable(DebuggerBrowsableState.Never)> _
    Private _status As StatusType
    <DebuggerBrowsable(DebuggerBrowsableState.Never)> _
    Private _connectedStatus As ConnectedStatusType
    <DebuggerBrowsable(DebuggerBrowsableState.Never)> _
    Private _title As String
    <DebuggerBrowsable(DebuggerBrowsableState.Never)> _
    Private _description As String
    <DebuggerBrowsable(DebuggerBrowsableState.Never)> _
    Private _notes As String
    <DebuggerBrowsable(DebuggerBrowsableState.Never)> _
    Private _originalDate As Date
    <DebuggerBrowsable(DebuggerBrowsableState.Never)> _
    Private _isDerived As Boolean
    <DebuggerBrowsable(DebuggerBrowsableState.Never)> _
    Private _derivedItemOffset As Integer
    <DebuggerBrowsable(DebuggerBrowsableState.Never)> _
    Private _transactionSupplyOrderID As Long
    <DebuggerBrowsable(DebuggerBrowsableState.Never)> _
    Private _transactionSalesOrderID As Long
    <DebuggerBrowsable(DebuggerBrowsableState.Never)> _
    Private _flags As Integer
    <DebuggerBrowsable(DebuggerBrowsableState.Never)> _
    Private Shared _empty As ActionItemInstance

    ''' <summary>
    ''' Lazily built snapshot of the backing fields, keyed by column name. Every setter sets it to
    ''' Nothing so that the next Items read rebuilds it.
    ''' </summary>
    Private _items As Dictionary(Of String, Object)

    ''' <summary>
    ''' Each member is a distinct power of two, so the four flags combine freely within one integer.
    ''' A new flag needs the next free bit, 16.
    ''' </summary>
    <System.Flags>
    Public Enum InstanceFlags
        EntityNotifiedOverdueOrder = 1
        VendorNotifiedNotPlaced = 2
        VendorNotifiedPlaced = 4
        VendorNotifiedNotRequired = 8

    End Enum

    ''' <summary>
    ''' Members after Pending take implicit values 1 to 4, and these numbers are what the Status
    ''' column stores and reads back. Inserting or reordering members would change the meaning of
    ''' stored rows.
    ''' </summary>
    Public Enum StatusType As Short
        Pending = 0
        Overdue
        Completed
        DerivedCompleted
        InProgress
    End Enum

    ''' <summary>
    ''' Values are implicit as well, from 0 for NotInstantiated to 3 for Deleted, and they are read
    ''' from the ConnectedStatus column.
    ''' </summary>
    Public Enum ConnectedStatusType As Short
        NotInstantiated = 0
        Connected
        Disconnected
        Deleted
    End Enum

#End Region

#Region " Public Properties "

    Public Overridable Property ActionItemInstanceID() As Integer
        Get
            Return Me._actionItemInstanceID
        End Get
        Set(ByVal value As Integer)
            ' Every setter follows this pattern: compare with the current field, assign, notify
            ' with the property name, then drop the Items cache. Assigning an equal value does
            ' nothing.
            If Not Me._actionItemInstanceID.Equals(value) Then
                Me._actionItemInstanceID = value
                OnPropertyChanged("ActionItemInstanceID")
                _items = Nothing
            End If
        End Set
    End Property

    Public Overridable Property ActionItemID() As Integer
        Get
            Return Me._actionItemID
        End Get
        Set(ByVal value As Integer)
            If Not Me._actionItemID.Equals(value) Then
                Me._actionItemID = value
                OnPropertyChanged("ActionItemID")
                _items = Nothing
            End If
        End Set
    End Property

    Public Overridable Property EntityID() As Long
        Get
            Return Me._entityID
        End Get
        Set(ByVal value As Long)
            If Not Me._entityID.Equals(value) Then
                Me._entityID = value
                OnPropertyChanged("EntityID")
                _items = Nothing
            End If
        End Set
    End Property

    Public Overridable Property ActionItemDate() As Date
        Get
            Return Me._actionItemDate
        End Get
        Set(ByVal value As Date)
            If Not Me._actionItemDate.Equals(value) Then
                Me._actionItemDate = value
                OnPropertyChanged("ActionItemDate")
                _items = Nothing
            End If
        End Set
    End Property

    Public Overridable Property Status() As StatusType
        Get
            Return Me._status
        End Get
        Set(ByVal value As StatusType)
            If Not Me._status.Equals(value) Then
                Me._status = value
                OnPropertyChanged("Status")
                _items = Nothing
            End If
        End Set
    End Property

    Public Overridable Property ConnectedStatus() As ConnectedStatusType
        Get
            Return Me._connectedStatus
        End Get
        Set(ByVal value As ConnectedStatusType)
            If Not Me._connectedStatus.Equals(value) Then
                Me._connectedStatus = value
                OnPropertyChanged("ConnectedStatus")
                _items = Nothing
            End If
        End Set
    End Property

    Public Overridable Property Title() As String
        Get
            Return Me._title
        End Get
        Set(ByVal value As String)
            ' The comparison handles Nothing on either side without calling Equals on a null
            ' field. Nothing to text and text to Nothing both count as a change, two Nothing
            ' values do not, and otherwise the comparison is ordinal string equality.
            If (Me._title Is Nothing AndAlso value IsNot Nothing) OrElse (value IsNot Nothing AndAlso Not Me._title.Equals(value)) OrElse (value Is Nothing AndAlso Me._title IsNot Nothing) Then
                Me._title = value
                OnPropertyChanged("Title")
                _items = Nothing
            End If
        End Set
    End Property

    Public Overridable Property Description() As String
        Get
            Return Me._description
        End Get
        Set(ByVal value As String)
            If (Me._description Is Nothing AndAlso value IsNot Nothing) OrElse (value IsNot Nothing AndAlso Not Me._description.Equals(value)) OrElse (value Is Nothing AndAlso Me._description IsNot Nothing) Then
                Me._description = value
                OnPropertyChanged("Description")
                _items = Nothing
            End If
        End Set
    End Property

    Public Overridable Property Notes() As String
        Get
            Return Me._notes
        End Get
        Set(ByVal value As String)
            If (Me._notes Is Nothing AndAlso value IsNot Nothing) OrElse (value IsNot Nothing AndAlso Not Me._notes.Equals(value)) OrElse (value Is Nothing AndAlso Me._notes IsNot Nothing) Then
                Me._notes = value
                OnPropertyChanged("Notes")
                _items = Nothing
            End If
        End Set
    End Property

    Public Overridable Property OriginalDate() As Date
        Get
            Return Me._originalDate
        End Get
        Set(ByVal value As Date)
            If Not Me._originalDate.Equals(value) Then
                Me._originalDate = value
                OnPropertyChanged("OriginalDate")
                _items = Nothing
            End If
        End Set
    End Property

    Public Overridable Property IsDerived() As Boolean
        Get
            Return Me._isDerived
        End Get
        Set(ByVal value As Boolean)
            If Not Me._isDerived.Equals(value) Then
                Me._isDerived = value
                OnPropertyChanged("IsDerived")
                _items = Nothing
            End If
        End Set
    End Property

    Public Overridable Property DerivedItemOffset() As Integer
        Get
            Return Me._derivedItemOffset
        End Get
        Set(ByVal value As Integer)
            If Not Me._derivedItemOffset.Equals(value) Then
                Me._derivedItemOffset = value
                OnPropertyChanged("DerivedItemOffset")
                _items = Nothing
            End If
        End Set
    End Property

    Public Overridable Property TransactionSupplyOrderID() As Long
        Get
            Return Me._transactionSupplyOrderID
        End Get
        Set(ByVal value As Long)
            If Not Me._transactionSupplyOrderID.Equals(value) Then
                Me._transactionSupplyOrderID = value
                OnPropertyChanged("TransactionSupplyOrderID")
                _items = Nothing
            End If
        End Set
    End Property

    Public Overridable Property TransactionSalesOrderID() As Long
        Get
            Return Me._transactionSalesOrderID
        End Get
        Set(ByVal value As Long)
            If Not Me._transactionSalesOrderID.Equals(value) Then
                Me._transactionSalesOrderID = value
                OnPropertyChanged("TransactionSalesOrderID")
                _items = Nothing
            End If
        End Set
    End Property

    Public Overridable Property Flags() As Integer
        Get
            Return Me._flags
        End Get
        Set(ByVal value As Integer)
            If Not Me._flags.Equals(value) Then
                Me._flags = value
                OnPropertyChanged("Flags")
                _items = Nothing
            End If
        End Set
    End Property

    <System.Xml.Serialization.XmlIgnore()> _
    Public Overrides ReadOnly Property Items As Dictionary(Of String, Object)
        Get
            ' Rebuilt only when a setter has cleared it. The values are boxed copies of the fields
            ' at that moment, and the keys match the column names used by the reader and
            ' dictionary constructors.
            If _items Is Nothing Then
                _items = New Dictionary(Of String, Object)
                _items.Add("ActionItemInstanceID", Me._actionItemInstanceID)
                _items.Add("ActionItemID", Me._actionItemID)
                _items.Add("EntityID", Me._entityID)
                _items.Add("ActionItemDate", Me._actionItemDate)
                _items.Add("Status", Me._status)
                _items.Add("ConnectedStatus", Me._connectedStatus)
                _items.Add("Title", Me._title)
                _items.Add("Description", Me._description)
                _items.Add("Notes", Me._notes)
                _items.Add("OriginalDate", Me._originalDate)
                _items.Add("IsDerived", Me._isDerived)
                _items.Add("DerivedItemOffset", Me._derivedItemOffset)
                _items.Add("TransactionSupplyOrderID", Me._transactionSupplyOrderID)
                _items.Add("TransactionSalesOrderID", Me._transactionSalesOrderID)
                _items.Add("Flags", Me._flags)
            End If
            Return _items
        End Get
    End Property

#End Region

    Public Sub New()

    End Sub

    ''' <summary>
    '''Constructor
    ''' </summary>
    ''' <remarks>Autogenerated on 23-Aug-2011 12:05:01</remarks>
    <System.Diagnostics.CodeAnalysis.SuppressMessage("Microsoft.Usage", "CA2214:DoNotCallOverridableMethodsInConstructors")> _
    Public Sub New(ByVal actionItemInstanceID As Integer, ByVal actionItemID As Integer, ByVal entityID As Long, ByVal actionItemDate As Date, ByVal status As StatusType, ByVal connectedStatus As ConnectedStatusType, ByVal title As String, ByVal description As String, ByVal notes As String, ByVal originalDate As Date, ByVal isDerived As Boolean, ByVal derivedItemOffset As Integer, ByVal transactionSupplyOrderID As Long, ByVal transactionSalesOrderID As Long, ByVal flags As Integer)

        ' Fields are assigned directly instead of through the setters, so no change notifications
        ' fire and ActionItem stays Nothing.
        MyClass.New()

        Me._actionItemInstanceID = actionItemInstanceID
        Me._actionItemID = actionItemID
        Me._entityID = entityID
        Me._actionItemDate = actionItemDate
        Me._status = status
        Me._connectedStatus = connectedStatus
        Me._title = title
        Me._description = description
        Me._notes = notes
        Me._originalDate = originalDate
        Me._isDerived = isDerived
        Me._derivedItemOffset = derivedItemOffset
        Me._transactionSupplyOrderID = transactionSupplyOrderID
        Me._transactionSalesOrderID = transactionSalesOrderID
        Me._flags = flags

    End Sub

    ''' <summary>
    ''' Constructor which accepts an IDataReader and populates the class from the columns in the reader
    ''' </summary>
    ''' <param name="reader">The IDataReader to be mapped to the class.  The reader is closed after the class has been populated</param>
    ''' <remarks>ActionItemInstanceID, ActionItemID, EntityID, ActionItemDate, Status, ConnectedStatus, Title, Description, Notes, OriginalDate, IsDerived, DerivedItemOffset, TransactionSupplyOrderID, TransactionSalesOrderID, Flags</remarks>
    <System.Diagnostics.CodeAnalysis.SuppressMessage("Microsoft.Usage", "CA2214:DoNotCallOverridableMethodsInConstructors")> _
    Public Sub New(ByVal reader As System.Data.IDataReader)
        ' Delegates to the two-argument constructor with True, so the reader is closed once this
        ' single row has been mapped.
        Me.New(reader, True)
    End Sub

    ''' <summary>
    ''' Constructor which accepts an IDataReader and populates the class from the columns in the reader
    ''' </summary>
    ''' <param name="reader">The IDataReader to be mapped to the class.  The reader is not closed after the read</param>
    ''' <remarks>ActionItemInstanceID, ActionItemID, EntityID, ActionItemDate, Status, ConnectedStatus, Title, Description, Notes, OriginalDate, IsDerived, DerivedItemOffset, TransactionSupplyOrderID, TransactionSalesOrderID, Flags</remarks>
    <System.Diagnostics.CodeAnalysis.SuppressMessage("Microsoft.Usage", "CA2214:DoNotCallOverridableMethodsInConstructors")> _
    Public Sub New(ByVal reader As System.Data.IDataReader, ByVal closeAfterRead As Boolean)
        Me.New()

        ' Each column falls back to the given default when it cannot be read; ids and the offset
        ' fall back to their type's MinValue.
        Me._actionItemInstanceID = Common.Data.DataHelper.TryGetValueFromReader(Of Integer)(reader, "ActionItemInstanceID", Integer.MinValue)
        Me._actionItemID = Common.Data.DataHelper.TryGetValueFromReader(Of Integer)(reader, "ActionItemID", Integer.MinValue)
        Me._entityID = Common.Data.DataHelper.TryGetValueFromReader(Of Long)(reader, "EntityID", Long.MinValue)
        Me._actionItemDate = Common.Data.DataHelper.TryGetValueFromReader(Of Date)(reader, "ActionItemDate", MxConstants.DATETIME_NULL)
        Me._status = Common.Data.DataHelper.TryGetValueFromReader(Of StatusType)(reader, "Status", StatusType.Pending)
        Me._connectedStatus = Common.Data.DataHelper.TryGetValueFromReader(Of ConnectedStatusType)(reader, "ConnectedStatus", ConnectedStatusType.NotInstantiated)
        ' Missing text columns give Nothing here, whereas the dictionary constructor gives
        ' String.Empty.
        Me._title = Common.Data.DataHelper.TryGetValueFromReader(Of String)(reader, "Title", Nothing)
        Me._description = Common.Data.DataHelper.TryGetValueFromReader(Of String)(reader, "Description", Nothing)
        Me._notes = Common.Data.DataHelper.TryGetValueFromReader(Of String)(reader, "Notes", Nothing)
        Me._originalDate = Common.Data.DataHelper.TryGetValueFromReader(Of Date)(reader, "OriginalDate", MxConstants.DATETIME_NULL)
        Me._isDerived = Common.Data.DataHelper.TryGetValueFromReader(Of Boolean)(reader, "IsDerived", False)
        Me._derivedItemOffset = Common.Data.DataHelper.TryGetValueFromReader(Of Integer)(reader, "DerivedItemOffset", Integer.MinValue)
        Me._transactionSupplyOrderID = Common.Data.DataHelper.TryGetValueFromReader(Of Long)(reader, "TransactionSupplyOrderID", Long.MinValue)
        Me._transactionSalesOrderID = Common.Data.DataHelper.TryGetValueFromReader(Of Long)(reader, "TransactionSalesOrderID", Long.MinValue)
        ' The Integer.MinValue fallback has only the sign bit set, so all four flag properties
        ' read False for it.
        Me._flags = Common.Data.DataHelper.TryGetValueFromReader(Of Integer)(reader, "Flags", Integer.MinValue)
        ' The parent ActionItem is read from the same row, so this call must stay before the
        ' optional Close below.
        NewExtended(reader)

        ' Pass False when the caller keeps reading further rows, as ActionItemFactory does with
        ' its reader.
        If closeAfterRead Then
            reader.Close()
        End If

    End Sub

    ''' <summary>
    ''' Constructor which accepts a dictionary (likely the output of IDataRecord.ToDictionary) and populates the class. 
    ''' </summary>
    ''' <param name="dictionary">The IDictionary to be mapped to the class.  Key names must be identical to column names</param>
    ''' <remarks>ActionItemInstanceID, ActionItemID, EntityID, ActionItemDate, Status, ConnectedStatus, Title, Description, Notes, OriginalDate, IsDerived, DerivedItemOffset, TransactionSupplyOrderID, TransactionSalesOrderID, Flags</remarks>
    <System.Diagnostics.CodeAnalysis.SuppressMessage("Microsoft.Usage", "CA2214:DoNotCallOverridableMethodsInConstructors")> _
    Public Sub New(ByVal dictionary As System.Collections.IDictionary)
        Me.New()

        Me._actionItemInstanceID = Common.Data.DataHelper.TryGetValueFromDictionary(Of Integer)(dictionary, "ActionItemInstanceID", Integer.MinValue)
        Me._actionItemID = Common.Data.DataHelper.TryGetValueFromDictionary(Of Integer)(dictionary, "ActionItemID", Integer.MinValue)
        Me._entityID = Common.Data.DataHelper.TryGetValueFromDictionary(Of Long)(dictionary, "EntityID", Long.MinValue)
        Me._actionItemDate = Common.Data.DataHelper.TryGetValueFromDictionary(Of Date)(dictionary, "ActionItemDate", MxConstants.DATETIME_NULL)
        Me._status = Common.Data.DataHelper.TryGetValueFromDictionary(Of StatusType)(dictionary, "Status", StatusType.Pending)
        Me._connectedStatus = Common.Data.DataHelper.TryGetValueFromDictionary(Of ConnectedStatusType)(dictionary, "ConnectedStatus", ConnectedStatusType.NotInstantiated)
        ' Missing text keys give String.Empty here, unlike the Nothing given by the reader
        ' constructor.
        Me._title = Common.Data.DataHelper.TryGetValueFromDictionary(Of String)(dictionary, "Title", String.Empty)
        Me._description = Common.Data.DataHelper.TryGetValueFromDictionary(Of String)(dictionary, "Description", String.Empty)
        Me._notes = Common.Data.DataHelper.TryGetValueFromDictionary(Of String)(dictionary, "Notes", String.Empty)
        Me._originalDate = Common.Data.DataHelper.TryGetValueFromDictionary(Of Date)(dictionary, "OriginalDate", MxConstants.DATETIME_NULL)
        Me._isDerived = Common.Data.DataHelper.TryGetValueFromDictionary(Of Boolean)(dictionary, "IsDerived", False)
        Me._derivedItemOffset = Common.Data.DataHelper.TryGetValueFromDictionary(Of Integer)(dictionary, "DerivedItemOffset", Integer.MinValue)
        Me._transactionSupplyOrderID = Common.Data.DataHelper.TryGetValueFromDictionary(Of Long)(dictionary, "TransactionSupplyOrderID", Long.MinValue)
        Me._transactionSalesOrderID = Common.Data.DataHelper.TryGetValueFromDictionary(Of Long)(dictionary, "TransactionSalesOrderID", Long.MinValue)
        ' No ActionItem is built from the dictionary, so the caller must assign one before using
        ' CssClass or DeliveryIsOverdue.
        Me._flags = Common.Data.DataHelper.TryGetValueFromDictionary(Of Integer)(dictionary, "Flags", Integer.MinValue)
    End Sub

    ''' <summary>
    ''' Copy constructor
    ''' </summary>
    ''' <param name="source">The instance whose values are copied</param>
    Public Sub New(ByVal source As ActionItemInstance)
        ' Values go through the setters of the new object, so only those differing from the
        ' defaults raise a notification. For example, Status Pending (0) or a zero ID fires no
        ' event. ActionItem, DerivedFrom and DerivedInstance are not copied.
        Me.New()

        Me.ActionItemInstanceID = source.ActionItemInstanceID
        Me.ActionItemID = source.ActionItemID
        Me.EntityID = source.EntityID
        Me.ActionItemDate = source.ActionItemDate
        Me.Status = source.Status
        Me.ConnectedStatus = source.ConnectedStatus
        Me.Title = source.Title
        Me.Description = source.Description
        Me.Notes = source.Notes
        Me.OriginalDate = source.OriginalDate
        Me.IsDerived = source.IsDerived
        Me.DerivedItemOffset = source.DerivedItemOffset
        Me.TransactionSupplyOrderID = source.TransactionSupplyOrderID
        Me.TransactionSalesOrderID = source.TransactionSalesOrderID
        Me.Flags = source.Flags
    End Sub



    ''' <summary>
    ''' Custom code to run at the end of the reader constructor
    ''' </summary>
    ''' <param name="reader">The IDataReader to be mapped to the class.</param>
    Private Sub NewExtended(ByVal reader As IDataReader)
        ' Runs with the reader still positioned on the current row and before any Close, so the
        ' parent item's columns must be in the same result set.
        Me.ActionItem = New ActionItem(reader, False)
    End Sub


    ''' <summary>
    ''' Built on first access and then returned as the same shared instance each time. Changes made
    ''' to it through its setters are therefore seen by every later caller.
    ''' </summary>
    Public Shared ReadOnly Property Empty() As ActionItemInstance
        Get

            If _empty Is Nothing Then
                _empty = New ActionItemInstance

                With _empty

                    .ActionItemInstanceID = Integer.MinValue
                    .ActionItemID = Integer.MinValue
                    .EntityID = Long.MinValue
                    .ActionItemDate = MxConstants.DATETIME_NULL
                    .Status = StatusType.Pending
                    .ConnectedStatus = ConnectedStatusType.NotInstantiated
                    .Title = String.Empty
                    .Description = String.Empty
                    .Notes = String.Empty
                    .OriginalDate = MxConstants.DATETIME_NULL
                    .IsDerived = False
                    .DerivedItemOffset = Integer.MinValue
                    .TransactionSupplyOrderID = Long.MinValue
                    .TransactionSalesOrderID = Long.MinValue
                    ' With Flags at Integer.MinValue, none of the four notification bits is set,
                    ' so the flag properties all read False.
                    .Flags = Integer.MinValue

                End With
            End If

            Return _empty

        End Get

    End Property


    ''' <summary>
    ''' Returns a generic list of PropertyInfo for the class
    ''' </summary>
    ''' <returns>PropertyInfo for ActionItemInstanceID, ActionItemID, EntityID, ActionItemDate, Status, ConnectedStatus, Title, Description, Notes, OriginalDate, IsDerived, DerivedItemOffset, TransactionSupplyOrderID, TransactionSalesOrderID, Flags</returns>
    ''' <remarks>Autogenerated</remarks>
    Public Shared Function PropertyInformation() As PropertyInfoCollection

        ' The properties are looked up by name string, so renaming a property without updating its
        ' string here adds a Nothing entry, because GetProperty returns Nothing for unknown names.
        Dim retVal As New PropertyInfoCollection
        Dim tType As Type = GetType(ActionItemInstance)

        retVal.Add(tType.GetProperty("ActionItemInstanceID"))
        retVal.Add(tType.GetProperty("ActionItemID"))
        retVal.Add(tType.GetProperty("EntityID"))
        retVal.Add(tType.GetProperty("ActionItemDate"))
        retVal.Add(tType.GetProperty("Status"))
        retVal.Add(tType.GetProperty("ConnectedStatus"))
        retVal.Add(tType.GetProperty("Title"))
        retVal.Add(tType.GetProperty("Description"))
        retVal.Add(tType.GetProperty("Notes"))
        retVal.Add(tType.GetProperty("OriginalDate"))
        retVal.Add(tType.GetProperty("IsDerived"))
        retVal.Add(tType.GetProperty("DerivedItemOffset"))
        retVal.Add(tType.GetProperty("TransactionSupplyOrderID"))
        retVal.Add(tType.GetProperty("TransactionSalesOrderID"))
        retVal.Add(tType.GetProperty("Flags"))

        Return retVal

    End Function

    ''' <summary>
    ''' Returns a generic list of PropertyInfo for the class
    ''' </summary>
    ''' <returns>PropertyInfo for ActionItemInstanceID, ActionItemID, EntityID, ActionItemDate, Status, ConnectedStatus, Title, Description, Notes, OriginalDate, IsDerived, DerivedItemOffset, TransactionSupplyOrderID, TransactionSalesOrderID, Flags</returns>
    ''' <remarks>Autogenerated</remarks>
    Public Shared Function ReaderPropertyInformation() As PropertyInfoCollection
        ' Returns the same list as PropertyInformation, because the reader maps the same fifteen
        ' columns.
        Return PropertyInformation()
    End Function


End Class
