' Carries one EFTPOS reconciliation row as a business object made of thirteen values, which can be
' filled from arguments, from a data reader's current row, from a dictionary or from another
' instance. Each property setter clears the cached Items dictionary. The Items getter rebuilds
' that dictionary on demand from the backing fields, so it reflects the values last set. Empty
' supplies one shared instance holding the default values Long.MinValue, Decimal.MinValue,
' String.Empty and MxConstants.DATETIME_NULL.
Imports RENVATEC.Utilities

<Serializable()> _
Public Class BankingEftposRecon
	Inherits MxBusinessObject

#Region " Business properties and methods "

	Public Sub New()

	End Sub

	''' <summary>
	''' Assigns the backing fields directly and bypasses the setters; _items is still Nothing here,
	''' so the first Items read builds from these values.
	''' </summary>
	Public Sub New(ByVal bankingEftposReconID As Long, ByVal bankingCloseID As Long, ByVal batchNo As String, ByVal cardType As String, ByVal collected As Boolean, ByVal amountCollected As Decimal, ByVal variance As Decimal, ByVal amountDeposit As Decimal, ByVal cashOut As Decimal, ByVal amountExpected As Decimal, ByVal transactionDate As Date, ByVal hOConfirmedByUserID As Long, ByVal entityID As Long)
		_bankingEftposReconID = bankingEftposReconID
		_bankingCloseID = bankingCloseID
		_batchNo = batchNo
		_cardType = cardType
		_collected = collected
		_amountCollected = amountCollected
		_variance = variance
		_amountDeposit = amountDeposit
		_cashOut = cashOut
		_amountExpected = amountExpected
		_transactionDate = transactionDate
		_hOConfirmedByUserID = hOConfirmedByUserID
		_entityID = entityID
	End Sub

	''' <summary>
	''' Reads only the row the reader is already on and never calls Read itself, so the caller must
	''' advance the reader first. Strings get Nothing as their default here, while the dictionary
	''' constructor and Empty use String.Empty. With the default closeAfterRead of True the reader
	''' is closed after this single row, which is why the list constructors pass False.
	''' </summary>
	Public Sub New(ByVal reader As IDataReader, Optional ByVal closeAfterRead As Boolean = True)
		_bankingEftposReconID = MxDataUtility.TryGetValueFromReader(reader, "BankingEftposReconID", Long.MinValue)
		_bankingCloseID = MxDataUtility.TryGetValueFromReader(reader, "BankingCloseID", Long.MinValue)
		_batchNo = MxDataUtility.TryGetValueFromReader(reader, "BatchNo", CType(Nothing, String))
		_cardType = MxDataUtility.TryGetValueFromReader(reader, "CardType", CType(Nothing, String))
		_collected = MxDataUtility.TryGetValueFromReader(reader, "Collected", False)
		_amountCollected = MxDataUtility.TryGetValueFromReader(reader, "AmountCollected", Decimal.MinValue)
		_variance = MxDataUtility.TryGetValueFromReader(reader, "Variance", Decimal.MinValue)
		_amountDeposit = MxDataUtility.TryGetValueFromReader(reader, "AmountDeposit", Decimal.MinValue)
		_cashOut = MxDataUtility.TryGetValueFromReader(reader, "CashOut", Decimal.MinValue)
		_amountExpected = MxDataUtility.TryGetValueFromReader(reader, "AmountExpected", Decimal.MinValue)
		_transactionDate = MxDataUtility.TryGetValueFromReader(reader, "TransactionDate", MxConstants.DATETIME_NULL)
		_hOConfirmedByUserID = MxDataUtility.TryGetValueFromReader(reader, "HOConfirmedByUserID", Long.MinValue)
		_entityID = MxDataUtility.TryGetValueFromReader(reader, "EntityID", Long.MinValue)

		If closeAfterRead Then
			reader.Close()
		End If
	End Sub

	''' <summary>
	''' Uses the same thirteen keys and defaults as the reader constructor, except that BatchNo and
	''' CardType default to String.Empty rather than Nothing.
	''' </summary>
	Public Sub New(ByVal dictionary As IDictionary)
		_bankingEftposReconID = MxDataUtility.TryGetValueFromDictionary(dictionary, "BankingEftposReconID", Long.MinValue)
		_bankingCloseID = MxDataUtility.TryGetValueFromDictionary(dictionary, "BankingCloseID", Long.MinValue)
		_batchNo = MxDataUtility.TryGetValueFromDictionary(dictionary, "BatchNo", String.Empty)
		_cardType = MxDataUtility.TryGetValueFromDictionary(dictionary, "CardType", String.Empty)
		_collected = MxDataUtility.TryGetValueFromDictionary(dictionary, "Collected", False)
		_amountCollected = MxDataUtility.TryGetValueFromDictionary(dictionary, "AmountCollected", Decimal.MinValue)
		_variance = MxDataUtility.TryGetValueFromDictionary(dictionary, "Variance", Decimal.MinValue)
		_amountDeposit = MxDataUtility.TryGetValueFromDictionary(dictionary, "AmountDeposit", Decimal.MinValue)
		_cashOut = MxDataUtility.TryGetValueFromDictionary(dictionary, "CashOut", Decimal.MinValue)
		_amountExpected = MxDataUtility.TryGetValueFromDictionary(dictionary, "AmountExpected", Decimal.MinValue)
		_transactionDate = MxDataUtility.TryGetValueFromDictionary(dictionary, "TransactionDate", MxConstants.DATETIME_NULL)
		_hOConfirmedByUserID = MxDataUtility.TryGetValueFromDictionary(dictionary, "HOConfirmedByUserID", Long.MinValue)
		_entityID = MxDataUtility.TryGetValueFromDictionary(dictionary, "EntityID", Long.MinValue)
	End Sub


	''' <summary>
	''' Copies through the public setters, so each assignment also clears _items. If source is
	''' Nothing, the first property read throws a NullReferenceException.
	''' </summary>
	Public Sub New(ByVal source As BankingEftposRecon)
		BankingEftposReconID = source.BankingEftposReconID
		BankingCloseID = source.BankingCloseID
		BatchNo = source.BatchNo
		CardType = source.CardType
		Collected = source.Collected
		AmountCollected = source.AmountCollected
		Variance = source.Variance
		AmountDeposit = source.AmountDeposit
		CashOut = source.CashOut
		AmountExpected = source.AmountExpected
		TransactionDate = source.TransactionDate
		HOConfirmedByUserID = source.HOConfirmedByUserID
		EntityID = source.EntityID
	End Sub

	''' <summary>
	''' Backing fields are written only by the constructors and the setters, and Long.MinValue is
	''' the default the loaders and Empty pass for the ID fields.
	''' </summary>
	Dim _bankingEftposReconID As Long
	Public Property BankingEftposReconID() As Long
		Get
			Return _bankingEftposReconID
		End Get
		Set(ByVal Value As Long)
			' Every setter follows this pattern: store the value, then drop the cached dictionary
			' so the next Items read rebuilds it. A new property needs both steps and a matching
			' entry in Items.
			_bankingEftposReconID = Value
			_items = Nothing
		End Set
	End Property

	Dim _bankingCloseID As Long
	Public Property BankingCloseID() As Long
		Get
			Return _bankingCloseID
		End Get
		Set(ByVal Value As Long)
			_bankingCloseID = Value
			_items = Nothing
		End Set
	End Property

	Dim _batchNo As String
	Public Property BatchNo() As String
		Get
			Return _batchNo
		End Get
		Set(ByVal Value As String)
			_batchNo = Value
			_items = Nothing
		End Set
	End Property

	Dim _cardType As String
	Public Property CardType() As String
		Get
			Return _cardType
		End Get
		Set(ByVal Value As String)
			_cardType = Value
			_items = Nothing
		End Set
	End Property

	Dim _collected As Boolean
	Public Property Collected() As Boolean
		Get
			Return _collected
		End Get
		Set(ByVal Value As Boolean)
			_collected = Value
			_items = Nothing
		End Set
	End Property

	''' <summary>
	''' Amount fields take Decimal.MinValue as their default in both loaders and in Empty.
	''' </summary>
	Dim _amountCollected As Decimal
	Public Property AmountCollected() As Decimal
		Get
			Return _amountCollected
		End Get
		Set(ByVal Value As Decimal)
			_amountCollected = Value
			_items = Nothing
		End Set
	End Property

	Dim _variance As Decimal
	Public Property Variance() As Decimal
		Get
			Return _variance
		End Get
		Set(ByVal Value As Decimal)
			_variance = Value
			_items = Nothing
		End Set
	End Property

	Dim _amountDeposit As Decimal
	Public Property AmountDeposit() As Decimal
		Get
			Return _amountDeposit
		End Get
		Set(ByVal Value As Decimal)
			_amountDeposit = Value
			_items = Nothing
		End Set
	End Property

	Dim _cashOut As Decimal
	Public Property CashOut() As Decimal
		Get
			Return _cashOut
		End Get
		Set(ByVal Value As Decimal)
			_cashOut = Value
			_items = Nothing
		End Set
	End Property

	Dim _amountExpected As Decimal
	Public Property AmountExpected() As Decimal
		Get
			Return _amountExpected
		End Get
		Set(ByVal Value As Decimal)
			_amountExpected = Value
			_items = Nothing
		End Set
	End Property

	''' <summary>
	''' TransactionDate defaults to MxConstants.DATETIME_NULL in both loaders and in Empty.
	''' </summary>
	Dim _transactionDate As Date
	Public Property TransactionDate() As Date
		Get
			Return _transactionDate
		End Get
		Set(ByVal Value As Date)
			_transactionDate = Value
			_items = Nothing
		End Set
	End Property

	Dim _hOConfirmedByUserID As Long
	Public Property HOConfirmedByUserID() As Long
		Get
			Return _hOConfirmedByUserID
		End Get
		Set(ByVal Value As Long)
			_hOConfirmedByUserID = Value
			_items = Nothing
		End Set
	End Property

	Dim _entityID As Long
	Public Property EntityID() As Long
		Get
			Return _entityID
		End Get
		Set(ByVal Value As Long)
			_entityID = Value
			_items = Nothing
		End Set
	End Property


#End Region

	''' <summary>
	''' Caches the name/value pairs; Nothing means the cache is not built yet or a setter has
	''' changed a value since.
	''' </summary>
	Dim _items As Generic.Dictionary(Of String, Object)
	''' <summary>
	''' Built lazily and kept until a setter runs, so the same dictionary instance is returned
	''' between changes. Edits a caller makes to it stay in the cache but never reach the backing
	''' fields. The keys match the column names used by both loaders, and XmlIgnore keeps this
	''' derived view out of XML serialization.
	''' </summary>
	<Xml.Serialization.XmlIgnoreAttribute()> _
	Public Overrides ReadOnly Property Items() As System.Collections.Generic.Dictionary(Of String, Object)
		Get
			If _items Is Nothing Then
				_items = New Generic.Dictionary(Of String, Object)

				' Values are copied in at build time, and a later setter call discards this
				' dictionary rather than updating it.
				_items.Add("BankingEftposReconID", _bankingEftposReconID)
				_items.Add("BankingCloseID", _bankingCloseID)
				_items.Add("BatchNo", _batchNo)
				_items.Add("CardType", _cardType)
				_items.Add("Collected", _collected)
				_items.Add("AmountCollected", _amountCollected)
				_items.Add("Variance", _variance)
				_items.Add("AmountDeposit", _amountDeposit)
				_items.Add("CashOut", _cashOut)
				_items.Add("AmountExpected", _amountExpected)
				_items.Add("TransactionDate", _transactionDate)
				_items.Add("HOConfirmedByUserID", _hOConfirmedByUserID)
				_items.Add("EntityID", _entityID)
			End If
			Return _items
		End Get
	End Property


    ''' <summary>
    ''' Created on the first read of Empty and then shared by every later caller.
    ''' </summary>
    Shared _empty As BankingEftposRecon = Nothing
    Public Shared ReadOnly Property Empty() As BankingEftposRecon
        Get
            If ReferenceEquals(_empty, Nothing) Then
                _empty = New BankingEftposRecon()
                ' Goes through the setters, giving the same defaults as the dictionary
                ' constructor, so BatchNo becomes String.Empty rather than the Nothing a reader
                ' would give.
                With _empty
                    .BankingEftposReconID = Long.MinValue
                    .BankingCloseID = Long.MinValue
                    .BatchNo = String.Empty
                    .CardType = String.Empty
                    .Collected = False
                    .AmountCollected = Decimal.MinValue
                    .Variance = Decimal.MinValue
                    .AmountDeposit = Decimal.MinValue
                    .CashOut = Decimal.MinValue
                    .AmountExpected = Decimal.MinValue
                    .TransactionDate = MxConstants.DATETIME_NULL
                    .HOConfirmedByUserID = Long.MinValue
                    .EntityID = Long.MinValue
                End With
            End If
            ' The same instance comes back each time, so a property changed on it is seen by every
            ' later user of Empty.
            Return _empty
        End Get
    End Property

End Class
