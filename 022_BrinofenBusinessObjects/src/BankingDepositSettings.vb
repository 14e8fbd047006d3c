' Carries one record of twenty-seven settings: a Long and an Integer identifier, twenty-four
' Boolean switches and one file path string. A record can be filled from constructor arguments,
' from the current row of a data reader, or from a dictionary keyed by column name. All three load
' paths write the backing fields directly. The property setters instead compare old and new
' values, call OnPropertyChanged and discard the cached Items dictionary only on a real change, so
' Items is rebuilt on its next read. The same twenty-seven names appear as reader columns,
' dictionary keys, Items keys and reflection lookups, and adding or renaming a setting means
' editing all of them together.
Imports Brinofen.Common.Domain.Base
Imports RENVATEC.Utilities
Imports System.ComponentModel
Imports Brinofen.Common.Domain
Imports System.Xml.Serialization
Imports System.Data.Common
Imports MxUtilities = Brinofen.Common.Utilities
Imports System.Data

''' <summary>
''' Marked Serializable, so the private fields travel with the object under binary serialization,
''' including the cached _items dictionary if it has been built. Every value property is
''' Overridable, so a subclass can replace the getter and setter logic described below.
''' </summary>
<Serializable()> _
Public Class BankingDepositSettings
    Inherits EntityBase

    ' Constructors
    Public Sub New()
    End Sub

    ''' <summary>
    ''' Takes every setting positionally, in the same order the fields are declared, with no
    ''' validation. Because the fields are assigned directly rather than through the properties, no
    ''' OnPropertyChanged call happens while the object is built. printOnVarianceFilePath may arrive
    ''' as Nothing and is kept that way.
    ''' </summary>
    Public Sub New( _
                    ByVal entityID As Long, _
                    ByVal bankingDepositSettingsID As Integer, _
                    ByVal showCollectionAmount As Boolean, _
                    ByVal showVariance As Boolean, _
                    ByVal showReceiptNo As Boolean, _
                    ByVal showDisclaimers As Boolean, _
                    ByVal showWitness As Boolean, _
                    ByVal allowLostOption As Boolean, _
                    ByVal allowSave As Boolean, _
                    ByVal showEFTPOS As Boolean, _
                    ByVal showReport As Boolean, _
                    ByVal showImport As Boolean, _
                    ByVal showAllUnconfirmed As Boolean, _
                    ByVal authorisationCheck As Boolean, _
                    ByVal showSumRecords As Boolean, _
                    ByVal showExpectedAmt As Boolean, _
                    ByVal syncOffline As Boolean, _
                    ByVal autoFillChubbAmount As Boolean, _
                    ByVal autoFillEftposAmount As Boolean, _
                    ByVal singleAuthorisationButton As Boolean, _
                    ByVal showChequeRecon As Boolean, _
                    ByVal showPettyCashRecon As Boolean, _
                    ByVal showHeaderCheckboxes As Boolean, _
                    ByVal showAlternateBagNo As Boolean, _
                    ByVal showBagDetailButton As Boolean, _
                    ByVal showCashInvestigationForm As Boolean, _
                    printOnVarianceFilePath As String)

        ' _items is still Nothing on a new object, so writing the fields directly here cannot
        ' leave a stale Items snapshot behind.
        _entityID = entityID
        _bankingDepositSettingsID = bankingDepositSettingsID
        _showCollectionAmount = showCollectionAmount
        _showVariance = showVariance
        _showReceiptNo = showReceiptNo
        _showDisclaimers = showDisclaimers
        _showWitness = showWitness
        _allowLostOption = allowLostOption
        _allowSave = allowSave
        _showEFTPOS = showEFTPOS
        _showReport = showReport
        _showImport = showImport
        _showAllUnconfirmed = showAllUnconfirmed
        _authorisationCheck = authorisationCheck
        _showSumRecords = showSumRecords
        _showExpectedAmt = showExpectedAmt
        _syncOffline = syncOffline
        _autoFillChubbAmount = autoFillChubbAmount
        _autoFillEftposAmount = autoFillEftposAmount
        _singleAuthorisationButton = singleAuthorisationButton
        _showChequeRecon = showChequeRecon
        _showPettyCashRecon = showPettyCashRecon
        _showHeaderCheckboxes = showHeaderCheckboxes
        _showAlternateBagNo = showAlternateBagNo
        _showBagDetailButton = showBagDetailButton
        _showCashInvestigationForm = showCashInvestigationForm
        ' Unlike the dictionary constructor and Empty, this path stores whatever string it is
        ' given, so a Nothing argument leaves PrintOnVarianceFilePath as Nothing rather than an
        ' empty string.
        _printOnVarianceFilePath = printOnVarianceFilePath

    End Sub

    ''' <summary>
    ''' Convenience overload that always closes the reader after the single row has been read. Loops
    ''' over several rows should call the two-argument form with False instead.
    ''' </summary>
    Public Sub New(ByVal reader As IDataReader)
        ' Delegates to the overload below with closeAfterRead = True.
        Me.New(reader, True)
    End Sub

    ''' <summary>
    ''' Reads exactly one record from whatever row the reader is already on. Read is never called
    ''' here, so the caller must position the reader first and advance it afterwards. The column
    ''' names looked up below are the same strings used as Items keys and property names.
    ''' </summary>
    Public Sub New(ByVal reader As IDataReader, ByVal closeAfterRead As Boolean)

        ' The two identifier fallbacks are Long.MinValue and Integer.MinValue, the same sentinel
        ' values that Empty assigns. A record built from a row with no usable ID therefore carries
        ' the same IDs as the Empty instance.
        _entityID = MxDataUtility.TryGetValueFromReader(Of Long)(reader, "EntityID", Long.MinValue)
        _bankingDepositSettingsID = MxDataUtility.TryGetValueFromReader(Of Integer)(reader, "BankingDepositSettingsID", Integer.MinValue)
        ' For Of Boolean the third argument Nothing is simply False in VB. Every one of the
        ' twenty-four switches read in this block therefore falls back to off rather than to an
        ' unset state.
        _showCollectionAmount = MxDataUtility.TryGetValueFromReader(Of Boolean)(reader, "ShowCollectionAmount", Nothing)
        _showVariance = MxDataUtility.TryGetValueFromReader(Of Boolean)(reader, "ShowVariance", Nothing)
        _showReceiptNo = MxDataUtility.TryGetValueFromReader(Of Boolean)(reader, "ShowReceiptNo", Nothing)
        _showDisclaimers = MxDataUtility.TryGetValueFromReader(Of Boolean)(reader, "ShowDisclaimers", Nothing)
        _showWitness = MxDataUtility.TryGetValueFromReader(Of Boolean)(reader, "ShowWitness", Nothing)
        _allowLostOption = MxDataUtility.TryGetValueFromReader(Of Boolean)(reader, "AllowLostOption", Nothing)
        _allowSave = MxDataUtility.TryGetValueFromReader(Of Boolean)(reader, "AllowSave", Nothing)
        _showEFTPOS = MxDataUtility.TryGetValueFromReader(Of Boolean)(reader, "ShowEFTPOS", Nothing)
        _showReport = MxDataUtility.TryGetValueFromReader(Of Boolean)(reader, "ShowReport", Nothing)
        _showImport = MxDataUtility.TryGetValueFromReader(Of Boolean)(reader, "ShowImport", Nothing)
        _showAllUnconfirmed = MxDataUtility.TryGetValueFromReader(Of Boolean)(reader, "ShowAllUnconfirmed", Nothing)
        _authorisationCheck = MxDataUtility.TryGetValueFromReader(Of Boolean)(reader, "AuthorisationCheck", Nothing)
        _showSumRecords = MxDataUtility.TryGetValueFromReader(Of Boolean)(reader, "ShowSumRecords", Nothing)
        _showExpectedAmt = MxDataUtility.TryGetValueFromReader(Of Boolean)(reader, "ShowExpectedAmt", Nothing)
        _syncOffline = MxDataUtility.TryGetValueFromReader(Of Boolean)(reader, "SyncOffline", Nothing)
        _autoFillChubbAmount = MxDataUtility.TryGetValueFromReader(Of Boolean)(reader, "AutoFillChubbAmount", Nothing)
        _autoFillEftposAmount = MxDataUtility.TryGetValueFromReader(Of Boolean)(reader, "AutoFillEftposAmount", Nothing)
        _singleAuthorisationButton = MxDataUtility.TryGetValueFromReader(Of Boolean)(reader, "SingleAuthorisationButton", Nothing)
        _showChequeRecon = MxDataUtility.TryGetValueFromReader(Of Boolean)(reader, "ShowChequeRecon", Nothing)
        _showPettyCashRecon = MxDataUtility.TryGetValueFromReader(Of Boolean)(reader, "ShowPettyCashRecon", Nothing)
        _showHeaderCheckboxes = MxDataUtility.TryGetValueFromReader(Of Boolean)(reader, "ShowHeaderCheckboxes", Nothing)
        _showAlternateBagNo = MxDataUtility.TryGetValueFromReader(Of Boolean)(reader, "ShowAlternateBagNo", Nothing)
        _showBagDetailButton = MxDataUtility.TryGetValueFromReader(Of Boolean)(reader, "ShowBagDetailButton", Nothing)
        _showCashInvestigationForm = MxDataUtility.TryGetValueFromReader(Of Boolean)(reader, "ShowCashInvestigationForm", Nothing)
        ' For the path column the third argument is Nothing, a null string. The dictionary
        ' constructor uses String.Empty for the same key, so the two load paths can disagree on
        ' the fallback.
        _printOnVarianceFilePath = MxDataUtility.TryGetValueFromReader(Of String)(reader, "PrintOnVarianceFilePath", Nothing)

        ' Close runs only after every read above has returned. If any of them throws, this line is
        ' never reached and the reader stays open for the caller to dispose. When closeAfterRead
        ' is False, the reader remains usable for further rows.
        If closeAfterRead Then reader.Close()

    End Sub

    ''' <summary>
    ''' Loads the same twenty-seven values by key from a non-generic IDictionary. The keys match
    ''' those that Items produces, and Dictionary(Of String, Object) implements IDictionary, so an
    ''' Items snapshot can be passed back in here. Like the other constructors, it assigns fields
    ''' directly and makes no OnPropertyChanged calls.
    ''' </summary>
    Public Sub New(dictionary As IDictionary)

        ' The ID fallbacks mirror the reader constructor: MinValue for both the Long and the
        ' Integer identifier.
        _entityID = MxDataUtility.TryGetValueFromDictionary(Of Long)(dictionary, "EntityID", Long.MinValue)
        _bankingDepositSettingsID = MxDataUtility.TryGetValueFromDictionary(Of Integer)(dictionary, "BankingDepositSettingsID", Integer.MinValue)
        _showCollectionAmount = MxDataUtility.TryGetValueFromDictionary(Of Boolean)(dictionary, "ShowCollectionAmount", Nothing)
        _showVariance = MxDataUtility.TryGetValueFromDictionary(Of Boolean)(dictionary, "ShowVariance", Nothing)
        _showReceiptNo = MxDataUtility.TryGetValueFromDictionary(Of Boolean)(dictionary, "ShowReceiptNo", Nothing)
        _showDisclaimers = MxDataUtility.TryGetValueFromDictionary(Of Boolean)(dictionary, "ShowDisclaimers", Nothing)
        _showWitness = MxDataUtility.TryGetValueFromDictionary(Of Boolean)(dictionary, "ShowWitness", Nothing)
        _allowLostOption = MxDataUtility.TryGetValueFromDictionary(Of Boolean)(dictionary, "AllowLostOption", Nothing)
        _allowSave = MxDataUtility.TryGetValueFromDictionary(Of Boolean)(dictionary, "AllowSave", Nothing)
        _showEFTPOS = MxDataUtility.TryGetValueFromDictionary(Of Boolean)(dictionary, "ShowEFTPOS", Nothing)
        _showReport = MxDataUtility.TryGetValueFromDictionary(Of Boolean)(dictionary, "ShowReport", Nothing)
        _showImport = MxDataUtility.TryGetValueFromDictionary(Of Boolean)(dictionary, "ShowImport", Nothing)
        _showAllUnconfirmed = MxDataUtility.TryGetValueFromDictionary(Of Boolean)(dictionary, "ShowAllUnconfirmed", Nothing)
        _authorisationCheck = MxDataUtility.TryGetValueFromDictionary(Of Boolean)(dictionary, "AuthorisationCheck", Nothing)
        _showSumRecords = MxDataUtility.TryGetValueFromDictionary(Of Boolean)(dictionary, "ShowSumRecords", Nothing)
        _showExpectedAmt = MxDataUtility.TryGetValueFromDictionary(Of Boolean)(dictionary, "ShowExpectedAmt", Nothing)
        _syncOffline = MxDataUtility.TryGetValueFromDictionary(Of Boolean)(dictionary, "SyncOffline", Nothing)
        _autoFillChubbAmount = MxDataUtility.TryGetValueFromDictionary(Of Boolean)(dictionary, "AutoFillChubbAmount", Nothing)
        _autoFillEftposAmount = MxDataUtility.TryGetValueFromDictionary(Of Boolean)(dictionary, "AutoFillEftposAmount", Nothing)
        _singleAuthorisationButton = MxDataUtility.TryGetValueFromDictionary(Of Boolean)(dictionary, "SingleAuthorisationButton", Nothing)
        _showChequeRecon = MxDataUtility.TryGetValueFromDictionary(Of Boolean)(dictionary, "ShowChequeRecon", Nothing)
        _showPettyCashRecon = MxDataUtility.TryGetValueFromDictionary(Of Boolean)(dictionary, "ShowPettyCashRecon", Nothing)
        _showHeaderCheckboxes = MxDataUtility.TryGetValueFromDictionary(Of Boolean)(dictionary, "ShowHeaderCheckboxes", Nothing)
        _showAlternateBagNo = MxDataUtility.TryGetValueFromDictionary(Of Boolean)(dictionary, "ShowAlternateBagNo", Nothing)
        _showBagDetailButton = MxDataUtility.TryGetValueFromDictionary(Of Boolean)(dictionary, "ShowBagDetailButton", Nothing)
        _showCashInvestigationForm = MxDataUtility.TryGetValueFromDictionary(Of Boolean)(dictionary, "ShowCashInvestigationForm", Nothing)
        ' Here the path falls back to String.Empty, which matches what Empty assigns, whereas the
        ' reader constructor passes Nothing for the same column.
        _printOnVarianceFilePath = MxDataUtility.TryGetValueFromDictionary(Of String)(dictionary, "PrintOnVarianceFilePath", String.Empty)

    End Sub

    ' Public Properties
    <DebuggerBrowsable(DebuggerBrowsableState.Never)> _
    Private _entityID As Long
    ''' <summary>
    ''' Every property in this class follows the same template. The getter returns the private
    ''' field. The setter writes the field, calls OnPropertyChanged with the property's own name and
    ''' clears _items, but only when the new value counts as different. The string passed to
    ''' OnPropertyChanged must be kept identical to the property name.
    ''' </summary>
    Public Overridable Property EntityID() As Long
        Get
            Return _entityID
        End Get
        Set(ByVal Value As Long)
            ' For a value type, CObj boxes the value into a new object that is never Nothing. The
            ' first and third clauses are therefore always False, and the test reduces to Not
            ' _entityID.Equals(Value). For example, with the field at 0, assigning 0 changes
            ' nothing, while assigning 5 stores 5, calls OnPropertyChanged and drops the cache.
            If (CObj(_entityID) Is Nothing AndAlso CObj(Value) IsNot Nothing) OrElse (CObj(Value) IsNot Nothing AndAlso Not _entityID.Equals(Value)) OrElse (CObj(Value) Is Nothing AndAlso CObj(_entityID) IsNot Nothing) Then
                _entityID = Value
                ' The notification fires after the field is written, so anything reading EntityID
                ' in response already sees the new value.
                OnPropertyChanged("EntityID")
                ' Reset the items
                _items = Nothing
            End If
        End Set
    End Property

    <DebuggerBrowsable(DebuggerBrowsableState.Never)> _
    Private _bankingDepositSettingsID As Integer
    ''' <summary>
    ''' Integer identifier with the same change test as EntityID. Its unset sentinel, used by Empty
    ''' and by both loading constructors, is Integer.MinValue, whereas a parameterless construction
    ''' leaves it at 0.
    ''' </summary>
    Public Overridable Property BankingDepositSettingsID() As Integer
        Get
            Return _bankingDepositSettingsID
        End Get
        Set(ByVal Value As Integer)
            ' As with EntityID, only the Equals clause can ever decide here, because a boxed
            ' Integer is never Nothing.
            If (CObj(_bankingDepositSettingsID) Is Nothing AndAlso CObj(Value) IsNot Nothing) OrElse (CObj(Value) IsNot Nothing AndAlso Not _bankingDepositSettingsID.Equals(Value)) OrElse (CObj(Value) Is Nothing AndAlso CObj(_bankingDepositSettingsID) IsNot Nothing) Then
                _bankingDepositSettingsID = Value
                OnPropertyChanged("BankingDepositSettingsID")
                ' Reset the items
                _items = Nothing
            End If
        End Set
    End Property

    <DebuggerBrowsable(DebuggerBrowsableState.Never)> _
    Private _showCollectionAmount As Boolean
    ''' <summary>
    ''' First of the twenty-four Boolean switches. Each switch has one backing field, one reader
    ''' column and one Items key, all spelled as the property name.
    ''' </summary>
    Public Overridable Property ShowCollectionAmount() As Boolean
        Get
            Return _showCollectionAmount
        End Get
        Set(ByVal Value As Boolean)
            ' With a Boolean, the condition is True only when Value differs from the field.
            ' Assigning True twice raises one notification and clears _items once, and the second
            ' assignment has no effect at all.
            If (CObj(_showCollectionAmount) Is Nothing AndAlso CObj(Value) IsNot Nothing) OrElse (CObj(Value) IsNot Nothing AndAlso Not _showCollectionAmount.Equals(Value)) OrElse (CObj(Value) Is Nothing AndAlso CObj(_showCollectionAmount) IsNot Nothing) Then
                _showCollectionAmount = Value
                OnPropertyChanged("ShowCollectionAmount")
                ' Reset the items
                _items = Nothing
            End If
        End Set
    End Property

    <DebuggerBrowsable(DebuggerBrowsableState.Never)> _
    Private _showVariance As Boolean
    Public Overridable Property ShowVariance() As Boolean
        Get
            Return _showVariance
        End Get
        Set(ByVal Value As Boolean)
            ' A repeated assignment of the current value leaves _items in place, so a previously
            ' built Items dictionary stays valid and is returned again unchanged.
            If (CObj(_showVariance) Is Nothing AndAlso CObj(Value) IsNot Nothing) OrElse (CObj(Value) IsNot Nothing AndAlso Not _showVariance.Equals(Value)) OrElse (CObj(Value) Is Nothing AndAlso CObj(_showVariance) IsNot Nothing) Then
                _showVariance = Value
                OnPropertyChanged("ShowVariance")
                ' Reset the items
                _items = Nothing
            End If
        End Set
    End Property

    <DebuggerBrowsable(DebuggerBrowsableState.Never)> _
    Private _showReceiptNo As Boolean
    Public Overridable Property ShowReceiptNo() As Boolean
        Get
            Return _showReceiptNo
        End Get
        Set(ByVal Value As Boolean)
            If (CObj(_showReceiptNo) Is Nothing AndAlso CObj(Value) IsNot Nothing) OrElse (CObj(Value) IsNot Nothing AndAlso Not _showReceiptNo.Equals(Value)) OrElse (CObj(Value) Is Nothing AndAlso CObj(_showReceiptNo) IsNot Nothing) Then
                _showReceiptNo = Value
                OnPropertyChanged("ShowReceiptNo")

                ' Reset the items
                _items = Nothing
            End If
        End Set
    End Property

    <DebuggerBrowsable(DebuggerBrowsableState.Never)> _
    Private _showDisclaimers As Boolean
    Public Overridable Property ShowDisclaimers() As Boolean
        Get
            Return _showDisclaimers
        End Get
        Set(ByVal Value As Boolean)
            If (CObj(_showDisclaimers) Is Nothing AndAlso CObj(Value) IsNot Nothing) OrElse (CObj(Value) IsNot Nothing AndAlso Not _showDisclaimers.Equals(Value)) OrElse (CObj(Value) Is Nothing AndAlso CObj(_showDisclaimers) IsNot Nothing) Then
                _showDisclaimers = Value
                OnPropertyChanged("ShowDisclaimers")

                ' Reset the items
                _items = Nothing
            End If
        End Set
    End Property

    <DebuggerBrowsable(DebuggerBrowsableState.Never)> _
    Private _showWitness As Boolean
    Public Overridable Property ShowWitness() As Boolean
        Get
            Return _showWitness
        End Get
        Set(ByVal Value As Boolean)
            If (CObj(_showWitness) Is Nothing AndAlso CObj(Value) IsNot Nothing) OrElse (CObj(Value) IsNot Nothing AndAlso Not _showWitness.Equals(Value)) OrElse (CObj(Value) Is Nothing AndAlso CObj(_showWitness) IsNot Nothing) Then
                _showWitness = Value
                OnPropertyChanged("ShowWitness")

                ' Reset the items
                _items = Nothing
            End If
        End Set
    End Property

    <DebuggerBrowsable(DebuggerBrowsableState.Never)> _
    Private _allowLostOption As Boolean
    Public Overridable Property AllowLostOption() As Boolean
        Get
            Return _allowLostOption
        End Get
        Set(ByVal Value As Boolean)
            ' Same change test as the other switches. Writing False to a new instance is a no-op,
            ' because the field already defaults to False.
            If (CObj(_allowLostOption) Is Nothing AndAlso CObj(Value) IsNot Nothing) OrElse (CObj(Value) IsNot Nothing AndAlso Not _allowLostOption.Equals(Value)) OrElse (CObj(Value) Is Nothing AndAlso CObj(_allowLostOption) IsNot Nothing) Then
                _allowLostOption = Value
                OnPropertyChanged("AllowLostOption")

                ' Reset the items
                _items = Nothing
            End If
        End Set
    End Property

    <DebuggerBrowsable(DebuggerBrowsableState.Never)> _
    Private _allowSave As Boolean
    Public Overridable Property AllowSave() As Boolean
        Get
            Return _allowSave
        End Get
        Set(ByVal Value As Boolean)
            If (CObj(_allowSave) Is Nothing AndAlso CObj(Value) IsNot Nothing) OrElse (CObj(Value) IsNot Nothing AndAlso Not _allowSave.Equals(Value)) OrElse (CObj(Value) Is Nothing AndAlso CObj(_allowSave) IsNot Nothing) Then
                _allowSave = Value
                OnPropertyChanged("AllowSave")

                ' Reset the items
                _items = Nothing
            End If
        End Set
    End Property

    <DebuggerBrowsable(DebuggerBrowsableState.Never)> _
    Private _showEFTPOS As Boolean
    Public Overridable Property ShowEFTPOS() As Boolean
        Get
            Return _showEFTPOS
        End Get
        Set(ByVal Value As Boolean)
            If (CObj(_showEFTPOS) Is Nothing AndAlso CObj(Value) IsNot Nothing) OrElse (CObj(Value) IsNot Nothing AndAlso Not _showEFTPOS.Equals(Value)) OrElse (CObj(Value) Is Nothing AndAlso CObj(_showEFTPOS) IsNot Nothing) Then
                _showEFTPOS = Value
                OnPropertyChanged("ShowEFTPOS")

                ' Reset the items
                _items = Nothing
            End If
        End Set
    End Property

    <DebuggerBrowsable(DebuggerBrowsableState.Never)> _
    Private _showReport As Boolean
    Public Overridable Property ShowReport() As Boolean
        Get
            Return _showReport
        End Get
        Set(ByVal Value As Boolean)
            ' Only the notification string and the field differ from the neighbouring switches.
            ' Copying this block for a new setting means changing all three names consistently.
            If (CObj(_showReport) Is Nothing AndAlso CObj(Value) IsNot Nothing) OrElse (CObj(Value) IsNot Nothing AndAlso Not _showReport.Equals(Value)) OrElse (CObj(Value) Is Nothing AndAlso CObj(_showReport) IsNot Nothing) Then
                _showReport = Value
                OnPropertyChanged("ShowReport")

                ' Reset the items
                _items = Nothing
            End If
        End Set
    End Property
    <DebuggerBrowsable(DebuggerBrowsableState.Never)> _
    Private _showImport As Boolean
    Public Overridable Property ShowImport() As Boolean
        Get
            Return _showImport
        End Get
        Set(ByVal Value As Boolean)
            If (CObj(_showImport) Is Nothing AndAlso CObj(Value) IsNot Nothing) OrElse (CObj(Value) IsNot Nothing AndAlso Not _showImport.Equals(Value)) OrElse (CObj(Value) Is Nothing AndAlso CObj(_showImport) IsNot Nothing) Then
                _showImport = Value
                OnPropertyChanged("ShowImport")

                ' Reset the items
                _items = Nothing
            End If
        End Set
    End Property

    <DebuggerBrowsable(DebuggerBrowsableState.Never)> _
    Private _showAllUnconfirmed As Boolean
    Public Overridable Property ShowAllUnconfirmed() As Boolean
        Get
            Return _showAllUnconfirmed
        End Get
        Set(ByVal Value As Boolean)
            If (CObj(_showAllUnconfirmed) Is Nothing AndAlso CObj(Value) IsNot Nothing) OrElse (CObj(Value) IsNot Nothing AndAlso Not _showAllUnconfirmed.Equals(Value)) OrElse (CObj(Value) Is Nothing AndAlso CObj(_showAllUnconfirmed) IsNot Nothing) Then
                _showAllUnconfirmed = Value
                OnPropertyChanged("ShowAllUnconfirmed")

                ' Reset the items
                _items = Nothing
            End If
        End Set
    End Property

    <DebuggerBrowsable(DebuggerBrowsableState.Never)> _
    Private _authorisationCheck As Boolean
    Public Overridable Property AuthorisationCheck() As Boolean
        Get
            Return _authorisationCheck
        End Get
        Set(ByVal Value As Boolean)
            If (CObj(_authorisationCheck) Is Nothing AndAlso CObj(Value) IsNot Nothing) OrElse (CObj(Value) IsNot Nothing AndAlso Not _authorisationCheck.Equals(Value)) OrElse (CObj(Value) Is Nothing AndAlso CObj(_authorisationCheck) IsNot Nothing) Then
                _authorisationCheck = Value
                OnPropertyChanged("AuthorisationCheck")

                ' Reset the items
                _items = Nothing
            End If
        End Set
    End Property

    <DebuggerBrowsable(DebuggerBrowsableState.Never)> _
    Private _showSumRecords As Boolean
    Public Overridable Property ShowSumRecords() As Boolean
        Get
            Return _showSumRecords
        End Get
        Set(ByVal Value As Boolean)
            ' Clearing _items here is what keeps Items in step with the properties. A caller still
            ' holding the old dictionary reference keeps the old value, because a fresh dictionary
            ' is built on the next read.
            If (CObj(_showSumRecords) Is Nothing AndAlso CObj(Value) IsNot Nothing) OrElse (CObj(Value) IsNot Nothing AndAlso Not _showSumRecords.Equals(Value)) OrElse (CObj(Value) Is Nothing AndAlso CObj(_showSumRecords) IsNot Nothing) Then
                _showSumRecords = Value
                OnPropertyChanged("ShowSumRecords")

                ' Reset the items
                _items = Nothing
            End If
        End Set
    End Property

    <DebuggerBrowsable(DebuggerBrowsableState.Never)> _
    Private _showExpectedAmt As Boolean
    Public Overridable Property ShowExpectedAmt() As Boolean
        Get
            Return _showExpectedAmt
        End Get
        Set(ByVal Value As Boolean)
            If (CObj(_showExpectedAmt) Is Nothing AndAlso CObj(Value) IsNot Nothing) OrElse (CObj(Value) IsNot Nothing AndAlso Not _showExpectedAmt.Equals(Value)) OrElse (CObj(Value) Is Nothing AndAlso CObj(_showExpectedAmt) IsNot Nothing) Then
                _showExpectedAmt = Value
                OnPropertyChanged("ShowExpectedAmt")

                ' Reset the items
                _items = Nothing
            End If
        End Set
    End Property

    <DebuggerBrowsable(DebuggerBrowsableState.Never)> _
    Private _syncOffline As Boolean
    Public Overridable Property SyncOffline() As Boolean
        Get
            Return _syncOffline
        End Get
        Set(ByVal Value As Boolean)
            ' Follows the same pattern: a notification plus cache reset only when the Boolean
            ' actually flips.
            If (CObj(_syncOffline) Is Nothing AndAlso CObj(Value) IsNot Nothing) OrElse (CObj(Value) IsNot Nothing AndAlso Not _syncOffline.Equals(Value)) OrElse (CObj(Value) Is Nothing AndAlso CObj(_syncOffline) IsNot Nothing) Then
                _syncOffline = Value
                OnPropertyChanged("SyncOffline")

                ' Reset the items
                _items = Nothing
            End If
        End Set
    End Property

    <DebuggerBrowsable(DebuggerBrowsableState.Never)> _
    Private _autoFillChubbAmount As Boolean
    Public Overridable Property AutoFillChubbAmount() As Boolean
        Get
            Return _autoFillChubbAmount
        End Get
        Set(ByVal Value As Boolean)
            If (CObj(_autoFillChubbAmount) Is Nothing AndAlso CObj(Value) IsNot Nothing) OrElse (CObj(Value) IsNot Nothing AndAlso Not _autoFillChubbAmount.Equals(Value)) OrElse (CObj(Value) Is Nothing AndAlso CObj(_autoFillChubbAmount) IsNot Nothing) Then
                _autoFillChubbAmount = Value
                OnPropertyChanged("AutoFillChubbAmount")

                ' Reset the items
                _items = Nothing
            End If
        End Set
    End Property

    <DebuggerBrowsable(DebuggerBrowsableState.Never)> _
    Private _autoFillEftposAmount As Boolean
    Public Overridable Property AutoFillEftposAmount() As Boolean
        Get
            Return _autoFillEftposAmount
        End Get
        Set(ByVal Value As Boolean)
            If (CObj(_autoFillEftposAmount) Is Nothing AndAlso CObj(Value) IsNot Nothing) OrElse (CObj(Value) IsNot Nothing AndAlso Not _autoFillEftposAmount.Equals(Value)) OrElse (CObj(Value) Is Nothing AndAlso CObj(_autoFillEftposAmount) IsNot Nothing) Then
                _autoFillEftposAmount = Value
                OnPropertyChanged("AutoFillEftposAmount")

                ' Reset the items
                _items = Nothing
            End If
        End Set
    End Property

    <DebuggerBrowsable(DebuggerBrowsableState.Never)> _
    Private _singleAuthorisationButton As Boolean
    Public Overridable Property SingleAuthorisationButton() As Boolean
        Get
            Return _singleAuthorisationButton
        End Get
        Set(ByVal Value As Boolean)
            ' Same pattern. Note that Empty assigns Nothing (False) to this switch, which on a new
            ' instance matches the default and so triggers no notification.
            If (CObj(_singleAuthorisationButton) Is Nothing AndAlso CObj(Value) IsNot Nothing) OrElse (CObj(Value) IsNot Nothing AndAlso Not _singleAuthorisationButton.Equals(Value)) OrElse (CObj(Value) Is Nothing AndAlso CObj(_singleAuthorisationButton) IsNot Nothing) Then
                _singleAuthorisationButton = Value
                OnPropertyChanged("SingleAuthorisationButton")

                ' Reset the items
                _items = Nothing
            End If
        End Set
    End Property

    <DebuggerBrowsable(DebuggerBrowsableState.Never)> _
    Private _showChequeRecon As Boolean
    Public Overridable Property ShowChequeRecon() As Boolean
        Get
            Return _showChequeRecon
        End Get
        Set(ByVal Value As Boolean)
            If (CObj(_showChequeRecon) Is Nothing AndAlso CObj(Value) IsNot Nothing) OrElse (CObj(Value) IsNot Nothing AndAlso Not _showChequeRecon.Equals(Value)) OrElse (CObj(Value) Is Nothing AndAlso CObj(_showChequeRecon) IsNot Nothing) Then
                _showChequeRecon = Value
                OnPropertyChanged("ShowChequeRecon")

                ' Reset the items
                _items = Nothing
            End If
        End Set
    End Property

    <DebuggerBrowsable(DebuggerBrowsableState.Never)> _
    Private _showPettyCashRecon As Boolean
    Public Overridable Property ShowPettyCashRecon() As Boolean
        Get
            Return _showPettyCashRecon
        End Get
        Set(ByVal Value As Boolean)
            If (CObj(_showPettyCashRecon) Is Nothing AndAlso CObj(Value) IsNot Nothing) OrElse (CObj(Value) IsNot Nothing AndAlso Not _showPettyCashRecon.Equals(Value)) OrElse (CObj(Value) Is Nothing AndAlso CObj(_showPettyCashRecon) IsNot Nothing) Then
                _showPettyCashRecon = Value
                OnPropertyChanged("ShowPettyCashRecon")

                ' Reset the items
                _items = Nothing
            End If
        End Set
    End Property

    <DebuggerBrowsable(DebuggerBrowsableState.Never)> _
    Private _showHeaderCheckboxes As Boolean
    Public Overridable Property ShowHeaderCheckboxes() As Boolean
        Get
            Return _showHeaderCheckboxes
        End Get
        Set(ByVal Value As Boolean)
            ' Same pattern as the preceding switches, with the notification name matching the
            ' Items key "ShowHeaderCheckboxes".
            If (CObj(_showHeaderCheckboxes) Is Nothing AndAlso CObj(Value) IsNot Nothing) OrElse (CObj(Value) IsNot Nothing AndAlso Not _showHeaderCheckboxes.Equals(Value)) OrElse (CObj(Value) Is Nothing AndAlso CObj(_showHeaderCheckboxes) IsNot Nothing) Then
                _showHeaderCheckboxes = Value
                OnPropertyChanged("ShowHeaderCheckboxes")

                ' Reset the items
                _items = Nothing
            End If
        End Set
    End Property

    <DebuggerBrowsable(DebuggerBrowsableState.Never)> _
    Private _showAlternateBagNo As Boolean
    Public Overridable Property ShowAlternateBagNo() As Boolean
        Get
            Return _showAlternateBagNo
        End Get
        Set(ByVal Value As Boolean)
            If (CObj(_showAlternateBagNo) Is Nothing AndAlso CObj(Value) IsNot Nothing) OrElse (CObj(Value) IsNot Nothing AndAlso Not _showAlternateBagNo.Equals(Value)) OrElse (CObj(Value) Is Nothing AndAlso CObj(_showAlternateBagNo) IsNot Nothing) Then
                _showAlternateBagNo = Value
                OnPropertyChanged("ShowAlternateBagNo")

                ' Reset the items
                _items = Nothing
            End If
        End Set
    End Property

    <DebuggerBrowsable(DebuggerBrowsableState.Never)> _
    Private _showBagDetailButton As Boolean
    Public Overridable Property ShowBagDetailButton() As Boolean
        Get
            Return _showBagDetailButton
        End Get
        Set(ByVal Value As Boolean)
            If (CObj(_showBagDetailButton) Is Nothing AndAlso CObj(Value) IsNot Nothing) OrElse (CObj(Value) IsNot Nothing AndAlso Not _showBagDetailButton.Equals(Value)) OrElse (CObj(Value) Is Nothing AndAlso CObj(_showBagDetailButton) IsNot Nothing) Then
                _showBagDetailButton = Value
                OnPropertyChanged("ShowBagDetailButton")

                ' Reset the items
                _items = Nothing
            End If
        End Set
    End Property

    <DebuggerBrowsable(DebuggerBrowsableState.Never)> _
    Private _showCashInvestigationForm As Boolean
    Public Overridable Property ShowCashInvestigationForm() As Boolean
        Get
            Return _showCashInvestigationForm
        End Get
        Set(ByVal Value As Boolean)
            ' Last of the Boolean switches. Its key, column name and reflection lookup all appear
            ' last among the Booleans in each list below, just before the path.
            If (CObj(_showCashInvestigationForm) Is Nothing AndAlso CObj(Value) IsNot Nothing) OrElse (CObj(Value) IsNot Nothing AndAlso Not _showCashInvestigationForm.Equals(Value)) OrElse (CObj(Value) Is Nothing AndAlso CObj(_showCashInvestigationForm) IsNot Nothing) Then
                _showCashInvestigationForm = Value
                OnPropertyChanged("ShowCashInvestigationForm")

                ' Reset the items
                _items = Nothing
            End If
        End Set
    End Property

    <DebuggerBrowsable(DebuggerBrowsableState.Never)> _
    Private _printOnVarianceFilePath As String
    ''' <summary>
    ''' The only reference-typed setting. Its field can legitimately be Nothing, for example after a
    ''' reader load that fell back to Nothing or after the full constructor was given Nothing. Its
    ''' change test therefore differs from the Boolean ones.
    ''' </summary>
    Public Overridable Property PrintOnVarianceFilePath() As String
        Get
            Return _printOnVarianceFilePath
        End Get
        Set(ByVal Value As String)
            ' OrElse and AndAlso short-circuit, so Equals is only called when both strings are
            ' non-null. Nothing to "a" matches the first clause, "a" to Nothing matches the third,
            ' and Nothing to Nothing matches none. String.Equals is ordinal and case-sensitive, so
            ' changing "x.txt" to "X.txt" counts as a change and clears _items.
            If (_printOnVarianceFilePath Is Nothing AndAlso Value IsNot Nothing) OrElse (Value IsNot Nothing AndAlso Not _printOnVarianceFilePath.Equals(Value)) OrElse (Value Is Nothing AndAlso _printOnVarianceFilePath IsNot Nothing) Then
                _printOnVarianceFilePath = Value
                OnPropertyChanged("PrintOnVarianceFilePath")

                ' Reset the items
                _items = Nothing
            End If
        End Set
    End Property


    ' Public ReadOnly Properties
    Private _items As Dictionary(Of String, Object)
    ''' <summary>
    ''' A lazily built snapshot of all twenty-seven values keyed by property name, cached in _items
    ''' until any setter detects a change. XmlIgnore keeps the dictionary out of XML serialization
    ''' of the object.
    ''' </summary>
    <XmlIgnore()> _
    Public Overrides ReadOnly Property Items() As Dictionary(Of String, Object)
        Get
            ' The dictionary is built only when none is cached. Repeated reads return the same
            ' instance, so changes a caller makes to the returned dictionary persist until the
            ' next property change discards it.
            If _items Is Nothing Then
                _items = New Dictionary(Of String, Object)
                ' Value-typed fields are boxed as they are added, so each entry holds the value at
                ' build time. For example, after reading Items, setting EntityID from 7 to 8
                ' clears the cache, and the next read shows 8.
                _items.Add("EntityID", _entityID)
                _items.Add("BankingDepositSettingsID", _bankingDepositSettingsID)
                _items.Add("ShowCollectionAmount", _showCollectionAmount)
                _items.Add("ShowVariance", _showVariance)
                _items.Add("ShowReceiptNo", _showReceiptNo)
                _items.Add("ShowDisclaimers", _showDisclaimers)
                _items.Add("ShowWitness", _showWitness)
                _items.Add("AllowLostOption", _allowLostOption)
                _items.Add("AllowSave", _allowSave)
                _items.Add("ShowEFTPOS", _showEFTPOS)
                _items.Add("ShowReport", _showReport)
                _items.Add("ShowImport", _showImport)
                _items.Add("ShowAllUnconfirmed", _showAllUnconfirmed)
                _items.Add("AuthorisationCheck", _authorisationCheck)
                _items.Add("ShowSumRecords", _showSumRecords)
                _items.Add("ShowExpectedAmt", _showExpectedAmt)
                _items.Add("SyncOffline", _syncOffline)
                _items.Add("AutoFillChubbAmount", _autoFillChubbAmount)
                _items.Add("AutoFillEftposAmount", _autoFillEftposAmount)
                _items.Add("SingleAuthorisationButton", _singleAuthorisationButton)
                _items.Add("ShowChequeRecon", _showChequeRecon)
                _items.Add("ShowPettyCashRecon", _showPettyCashRecon)
                _items.Add("ShowHeaderCheckboxes", _showHeaderCheckboxes)
                _items.Add("ShowAlternateBagNo", _showAlternateBagNo)
                _items.Add("ShowBagDetailButton", _showBagDetailButton)
                _items.Add("ShowCashInvestigationForm", _showCashInvestigationForm)
                ' The path is stored as is, so this entry can hold Nothing when the field is
                ' Nothing.
                _items.Add("PrintOnVarianceFilePath", _printOnVarianceFilePath)
            End If
            ' The same cached instance is returned until a setter sets _items back to Nothing.
            Return _items
        End Get
    End Property

    ''' <summary>
    ''' A single shared instance used as the unset value of this type, created on first access and
    ''' reused for the lifetime of the application domain.
    ''' </summary>
    <DebuggerBrowsable(DebuggerBrowsableState.Never)> _
    Private Shared _empty As BankingDepositSettings
    ''' <summary>
    ''' Returns the shared object itself, not a copy, so any assignment made through it is seen by
    ''' every later caller of Empty.
    ''' </summary>
    Public Shared ReadOnly Property Empty() As BankingDepositSettings
        Get
            ' The sentinel is built on first use only. Later reads skip the block and return the
            ' stored reference.
            If _empty Is Nothing Then
                ' The parameterless constructor leaves the IDs at 0, the switches at False and the
                ' path at Nothing. The assignments below then move the object to its sentinel
                ' state.
                _empty = New BankingDepositSettings()
                ' Values are assigned through the properties rather than the fields, so each
                ' assignment that differs from the default goes through the setter and calls
                ' OnPropertyChanged.
                With _empty
                    ' Long.MinValue differs from the default 0, so this assignment fires a change.
                    ' The MinValue sentinels here match the fallbacks the loading constructors
                    ' pass for missing IDs.
                    .EntityID = Long.MinValue
                    .BankingDepositSettingsID = Integer.MinValue
                    ' Nothing converts to False for a Boolean, the value the field already holds.
                    ' This assignment and the twenty-three that follow therefore leave the object
                    ' unchanged and make no OnPropertyChanged call.
                    .ShowCollectionAmount = Nothing
                    .ShowVariance = Nothing
                    .ShowReceiptNo = Nothing
                    .ShowDisclaimers = Nothing
                    .ShowWitness = Nothing
                    .AllowLostOption = Nothing
                    .AllowSave = Nothing
                    .ShowEFTPOS = Nothing
                    .ShowReport = Nothing
                    .ShowImport = Nothing
                    .ShowAllUnconfirmed = Nothing
                    .AuthorisationCheck = Nothing
                    .ShowSumRecords = Nothing
                    .ShowExpectedAmt = Nothing
                    .SyncOffline = Nothing
                    .AutoFillChubbAmount = Nothing
                    .AutoFillEftposAmount = Nothing
                    .SingleAuthorisationButton = Nothing
                    .ShowChequeRecon = Nothing
                    .ShowPettyCashRecon = Nothing
                    .ShowHeaderCheckboxes = Nothing
                    .ShowAlternateBagNo = Nothing
                    .ShowBagDetailButton = Nothing
                    .ShowCashInvestigationForm = Nothing
                    ' The path moves from Nothing to String.Empty, which matches the first clause
                    ' of its setter and fires a change. Empty thus reports an empty string rather
                    ' than Nothing for this setting.
                    .PrintOnVarianceFilePath = String.Empty
                End With
            End If
            ' Every caller gets this same reference, so comparing with Is against Empty identifies
            ' the sentinel object itself, not merely a record with the same values.
            Return _empty
        End Get
    End Property

#Region "Mapping Functions"

    ''' <summary>
    ''' Builds, by reflection, a new collection of the PropertyInfo objects for all twenty-seven
    ''' settings, in declaration order. A fresh collection is created on every call, so callers may
    ''' alter the result without affecting each other.
    ''' </summary>
    Public Shared Function PropertyInformation() As PropertyInfoCollection


        ' The collection is filled in the same order used by the constructors and by Items.
        Dim piBankingDepositSettingsDAO As New PropertyInfoCollection()
        ' GetType resolves to this class, not to a runtime subclass, so an overriding property in
        ' a derived type is not reached through this lookup.
        Dim settingsType As Type = GetType(BankingDepositSettings)

        ' GetProperty looks up public properties by exact, case-sensitive name and returns Nothing
        ' when none matches. If a property is renamed without updating its string here, a Nothing
        ' entry is added.
        piBankingDepositSettingsDAO.Add(settingsType.GetProperty("EntityID"))
        piBankingDepositSettingsDAO.Add(settingsType.GetProperty("BankingDepositSettingsID"))
        piBankingDepositSettingsDAO.Add(settingsType.GetProperty("ShowCollectionAmount"))
        piBankingDepositSettingsDAO.Add(settingsType.GetProperty("ShowVariance"))
        piBankingDepositSettingsDAO.Add(settingsType.GetProperty("ShowReceiptNo"))
        piBankingDepositSettingsDAO.Add(settingsType.GetProperty("ShowDisclaimers"))
        piBankingDepositSettingsDAO.Add(settingsType.GetProperty("ShowWitness"))
        piBankingDepositSettingsDAO.Add(settingsType.GetProperty("AllowLostOption"))
        piBankingDepositSettingsDAO.Add(settingsType.GetProperty("AllowSave"))
        piBankingDepositSettingsDAO.Add(settingsType.GetProperty("ShowEFTPOS"))
        piBankingDepositSettingsDAO.Add(settingsType.GetProperty("ShowReport"))
        piBankingDepositSettingsDAO.Add(settingsType.GetProperty("ShowImport"))
        piBankingDepositSettingsDAO.Add(settingsType.GetProperty("ShowAllUnconfirmed"))
        piBankingDepositSettingsDAO.Add(settingsType.GetProperty("AuthorisationCheck"))
        piBankingDepositSettingsDAO.Add(settingsType.GetProperty("ShowSumRecords"))
        piBankingDepositSettingsDAO.Add(settingsType.GetProperty("ShowExpectedAmt"))
        piBankingDepositSettingsDAO.Add(settingsType.GetProperty("SyncOffline"))
        piBankingDepositSettingsDAO.Add(settingsType.GetProperty("AutoFillChubbAmount"))
        piBankingDepositSettingsDAO.Add(settingsType.GetProperty("AutoFillEftposAmount"))
        piBankingDepositSettingsDAO.Add(settingsType.GetProperty("SingleAuthorisationButton"))
        piBankingDepositSettingsDAO.Add(settingsType.GetProperty("ShowChequeRecon"))
        piBankingDepositSettingsDAO.Add(settingsType.GetProperty("ShowPettyCashRecon"))
        piBankingDepositSettingsDAO.Add(settingsType.GetProperty("ShowHeaderCheckboxes"))
        piBankingDepositSettingsDAO.Add(settingsType.GetProperty("ShowAlternateBagNo"))
        piBankingDepositSettingsDAO.Add(settingsType.GetProperty("ShowBagDetailButton"))
        piBankingDepositSettingsDAO.Add(settingsType.GetProperty("ShowCashInvestigationForm"))
        ' The path property is added last, matching its position in the constructors and in Items.
        piBankingDepositSettingsDAO.Add(settingsType.GetProperty("PrintOnVarianceFilePath"))
        ' Returns the newly built collection. Nothing is cached, so each call repeats the
        ' twenty-seven reflection lookups.
        Return piBankingDepositSettingsDAO

    End Function

    ''' <summary>
    ''' Provides the reflection list used for mapping reader rows. It is exactly the same set and
    ''' order as PropertyInformation, which fits the reader constructor using the property names as
    ''' column names.
    ''' </summary>
    Public Shared Function ReaderPropertyInformation() As PropertyInfoCollection

        ' Delegates directly, so any change to PropertyInformation applies here too.
        Return PropertyInformation()

    End Function

#End Region


End Class
