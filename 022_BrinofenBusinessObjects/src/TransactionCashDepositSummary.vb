' Represents a cash deposit closing record for a cashier, shift or store close and builds a
' display line for it. Fields come from a constructor, a DataRow, the current row of a data reader
' or a dictionary, with MinValue, DATETIME_NULL, Nothing or empty strings standing in for missing
' columns. Items is a lazily built name-to-value snapshot of the fields; every property setter
' discards it so the next read rebuilds it, while the field-assigning constructors skip the
' setters because no snapshot exists yet. ToString reads its values through Items.
Imports System.Data
Imports System.Text
Imports System.Xml.Serialization
Imports RENVATEC.Utilities

''' <summary>
''' Business Object
''' </summary>
''' <remarks>
''' <para>TransactionCashDepositSummary</para>
''' </remarks>
<Serializable()>
Public Class TransactionCashDepositSummary
    Inherits MxBusinessObject

#Region " Enumerations"

    ''' <summary>
    ''' Here the enum supplies only the description texts that CashDeposit joins into its display
    ''' line.
    ''' </summary>
    Public Enum CashDepositMsg As Byte
        <EnumDescription("Cashier Close")> CashierClose = 1
        <EnumDescription("Shift Close")> ShiftClose = 2
        <EnumDescription("Store Close")> StoreClose = 3
        <EnumDescription("Register")> Register = 4
        <EnumDescription("Shift")> Shift = 5

    End Enum

#End Region

    ''' <summary>
    ''' Cached snapshot behind Items; Nothing means it must be rebuilt from the current fields.
    ''' </summary>
    Private _items As Collections.Generic.Dictionary(Of String, Object)

    Public Sub New()
    End Sub

    ''' <summary>
    ''' Builds "closing type - CloseDateText: who", for example Type "Shift Close", CloseDateText
    ''' "Mon", RegisterNumber 3 and ShiftNumber 2 give "Shift Close - Mon: Register 3 (Shift2)",
    ''' with no space before the shift number.
    ''' </summary>
    Public ReadOnly Property CashDeposit() As String
        Get
            Dim cashierShiftNumber As String = ""
            Dim closingType As String = ""
            ' Type is matched against literal description texts, so any other Type, Nothing
            ' included, leaves both parts empty and the result is " - CloseDateText: ".
            If Type = "Cashier Close" Then
                closingType = EnumUtils(Of CashDepositMsg).GetDescription(CashDepositMsg.CashierClose)
                ' For a cashier close with no operator name, the who part stays empty.
                If String.IsNullOrEmpty(OperatorName) = False Then
                    cashierShiftNumber = OperatorName
                End If
            ElseIf Type = "Shift Close" Then
                closingType = EnumUtils(Of CashDepositMsg).GetDescription(CashDepositMsg.ShiftClose)
                cashierShiftNumber = String.Format("{0} {1}", EnumUtils(Of CashDepositMsg).GetDescription(CashDepositMsg.Register), RegisterNumber)
            ElseIf Type = "Store Close" Then
                closingType = EnumUtils(Of CashDepositMsg).GetDescription(CashDepositMsg.StoreClose)
                ' A store close repeats the fixed text as the who part.
                cashierShiftNumber = "Store Close"
            End If
            Dim translatedString As String = String.Format("{0} - {1}: {2}", closingType, CloseDateText, cashierShiftNumber)

            ' Only a ShiftNumber of exactly 0 leaves out the suffix; negative values are appended
            ' as well.
            If ShiftNumber <> 0 Then
                translatedString += String.Format(" ({0}{1})", EnumUtils(Of CashDepositMsg).GetDescription(CashDepositMsg.Shift), ShiftNumber)
            End If

            Return translatedString
        End Get
    End Property

    Private _type As String
    ''' <summary>
    ''' Each setter clears _items so the next Items read reflects the new value; every property
    ''' below follows the same pattern.
    ''' </summary>
    Public Property [Type]() As String
        Get
            Return _type
        End Get
        Set(ByVal value As String)
            _type = value
            _items = Nothing
        End Set
    End Property

    Private _closeDate As DateTime
    Public Property CloseDate() As DateTime
        Get
            Return _closeDate
        End Get
        Set(ByVal value As DateTime)
            _closeDate = value
            _items = Nothing
        End Set
    End Property

    Private _operatorName As String
    Public Property OperatorName() As String
        Get
            Return _operatorName
        End Get
        Set(ByVal value As String)
            _operatorName = value
            _items = Nothing
        End Set
    End Property

    Private _registerNumber As Int32
    Public Property RegisterNumber() As Int32
        Get
            Return _registerNumber
        End Get
        Set(ByVal value As Int32)
            _registerNumber = value
            _items = Nothing
        End Set
    End Property

    Private _shiftNumber As Int64
    Public Property ShiftNumber() As Int64
        Get
            Return _shiftNumber
        End Get
        Set(ByVal value As Int64)
            _shiftNumber = value
            _items = Nothing
        End Set
    End Property

    Private _transactionCashDepositID As Int64
    Public Property TransactionCashDepositID() As Int64
        Get
            Return _transactionCashDepositID
        End Get
        Set(ByVal value As Int64)
            _transactionCashDepositID = value
            _items = Nothing
        End Set
    End Property

    Private _authorised As Int32
    Public Property Authorised() As Int32
        Get
            Return _authorised
        End Get
        Set(ByVal value As Int32)
            _authorised = value
            _items = Nothing
        End Set
    End Property

    Private _closeDateText As String
    ''' <summary>
    ''' Preformatted text used verbatim in CashDeposit; it is stored separately and never derived
    ''' from CloseDate.
    ''' </summary>
    Public Property CloseDateText() As String
        Get
            Return _closeDateText
        End Get
        Set(ByVal value As String)
            _closeDateText = value
            _items = Nothing
        End Set
    End Property

#Region " Constructors "

    ''' <summary>
    ''' Assigns fields directly rather than through the setters; _items is still Nothing here, so
    ''' there is nothing to clear.
    ''' </summary>
    Public Sub New(ByVal type As String, ByVal closeDate As DateTime, ByVal operatorName As String, ByVal registerNumber As Int32, ByVal shiftNumber As Int64, ByVal transactionCashDepositID As Int64, ByVal authorised As Int32, ByVal closeDateText As String)
        Me._type = type
        Me._closeDate = closeDate
        Me._operatorName = operatorName
        Me._registerNumber = registerNumber
        Me._shiftNumber = shiftNumber
        Me._transactionCashDepositID = transactionCashDepositID
        Me._authorised = authorised
        Me._closeDateText = closeDateText
    End Sub

    ''' <summary>
    ''' The third argument is the fallback given to TryGetValueFromRow: Nothing for strings,
    ''' DATETIME_NULL for the date and MinValue for numbers.
    ''' </summary>
    Public Sub New(ByVal row As DataRow)
        Me._type = MxDataUtility.TryGetValueFromRow(Of String)(row, "Type", Nothing)
        Me._closeDate = MxDataUtility.TryGetValueFromRow(Of DateTime)(row, "CloseDate", MxConstants.DATETIME_NULL)
        Me._operatorName = MxDataUtility.TryGetValueFromRow(Of String)(row, "OperatorName", Nothing)
        Me._registerNumber = MxDataUtility.TryGetValueFromRow(Of Int32)(row, "RegisterNumber", Int32.MinValue)
        Me._shiftNumber = MxDataUtility.TryGetValueFromRow(Of Int64)(row, "ShiftNumber", Int64.MinValue)
        Me._transactionCashDepositID = MxDataUtility.TryGetValueFromRow(Of Int64)(row, "TransactionCashDepositID", Int64.MinValue)
        Me._authorised = MxDataUtility.TryGetValueFromRow(Of Int32)(row, "Authorised", Int32.MinValue)
        Me._closeDateText = MxDataUtility.TryGetValueFromRow(Of String)(row, "CloseDateText", Nothing)
    End Sub

    ''' <summary>
    ''' Reads the reader's current row without calling Read, so the caller must position the reader
    ''' first; pass False to keep it open when reading several rows.
    ''' </summary>
    Public Sub New(ByVal reader As IDataReader, Optional ByVal closeAfterRead As Boolean = True)
        Me._type = MxDataUtility.TryGetValueFromReader(Of String)(reader, "Type", Nothing)
        Me._closeDate = MxDataUtility.TryGetValueFromReader(Of DateTime)(reader, "CloseDate", MxConstants.DATETIME_NULL)
        Me._operatorName = MxDataUtility.TryGetValueFromReader(Of String)(reader, "OperatorName", Nothing)
        Me._registerNumber = MxDataUtility.TryGetValueFromReader(Of Int32)(reader, "RegisterNumber", Int32.MinValue)
        Me._shiftNumber = MxDataUtility.TryGetValueFromReader(Of Int64)(reader, "ShiftNumber", Int64.MinValue)
        Me._transactionCashDepositID = MxDataUtility.TryGetValueFromReader(Of Int64)(reader, "TransactionCashDepositID", Int64.MinValue)
        Me._authorised = MxDataUtility.TryGetValueFromReader(Of Int32)(reader, "Authorised", Int32.MinValue)
        Me._closeDateText = MxDataUtility.TryGetValueFromReader(Of String)(reader, "CloseDateText", Nothing)
        If closeAfterRead Then reader.Close()
    End Sub

    ''' <summary>
    ''' Unlike the row and reader constructors, missing strings fall back to String.Empty instead of
    ''' Nothing.
    ''' </summary>
    Public Sub New(ByVal dictionary As Collections.IDictionary)
        Me._type = MxDataUtility.TryGetValueFromDictionary(dictionary, "Type", String.Empty)
        Me._closeDate = MxDataUtility.TryGetValueFromDictionary(dictionary, "CloseDate", MxConstants.DATETIME_NULL)
        Me._operatorName = MxDataUtility.TryGetValueFromDictionary(dictionary, "OperatorName", String.Empty)
        Me._registerNumber = MxDataUtility.TryGetValueFromDictionary(dictionary, "RegisterNumber", Int32.MinValue)
        Me._shiftNumber = MxDataUtility.TryGetValueFromDictionary(dictionary, "ShiftNumber", Int64.MinValue)
        Me._transactionCashDepositID = MxDataUtility.TryGetValueFromDictionary(dictionary, "TransactionCashDepositID", Int64.MinValue)
        Me._authorised = MxDataUtility.TryGetValueFromDictionary(dictionary, "Authorised", Int32.MinValue)
        Me._closeDateText = MxDataUtility.TryGetValueFromDictionary(dictionary, "CloseDateText", String.Empty)
    End Sub

    ''' <summary>
    ''' Clone
    ''' </summary>
    ''' <param name="source">Source.</param>
    Public Sub New(ByVal source As TransactionCashDepositSummary)
        ' Copies through the setters, each of which clears _items; a new instance has no snapshot
        ' yet, so this only costs the assignments.
        Me.Type = source.Type
        Me.CloseDate = source.CloseDate
        Me.OperatorName = source.OperatorName
        Me.RegisterNumber = source.RegisterNumber
        Me.ShiftNumber = source.ShiftNumber
        Me.TransactionCashDepositID = source.TransactionCashDepositID
        Me.Authorised = source.Authorised
        Me.CloseDateText = source.CloseDateText
    End Sub

#End Region

    ''' <summary>
    ''' Left out of XML serialization because it only mirrors the fields. Keys are added in a fixed
    ''' order, and value-type fields are boxed when added, so the dictionary holds copies taken when
    ''' it was built and stays correct only because every setter clears it.
    ''' </summary>
    <XmlIgnore()>
    Public Overrides ReadOnly Property Items() As Collections.Generic.Dictionary(Of String, Object)
        Get
            If _items Is Nothing Then
                _items = New Collections.Generic.Dictionary(Of String, Object)
                _items.Add("Type", _type)
                _items.Add("CloseDate", _closeDate)
                _items.Add("OperatorName", _operatorName)
                _items.Add("RegisterNumber", _registerNumber)
                _items.Add("ShiftNumber", _shiftNumber)
                _items.Add("TransactionCashDepositID", _transactionCashDepositID)
                _items.Add("Authorised", _authorised)
                _items.Add("CloseDateText", _closeDateText)
            End If
            Return _items
        End Get
    End Property

#Region " Static Members "

    ''' <summary>
    ''' Created on the first access to Empty and returned on every later access, so all callers
    ''' share one instance.
    ''' </summary>
    Private Shared _empty As TransactionCashDepositSummary    ' Recycle a single instance whenever possible
    Public Shared ReadOnly Property [Empty]() As TransactionCashDepositSummary
        Get
            If _empty Is Nothing Then
                _empty = New TransactionCashDepositSummary()
                ' Uses the same fallbacks as the dictionary constructor: empty strings,
                ' DATETIME_NULL and MinValue numbers.
                With _empty
                    .Type = String.Empty
                    .CloseDate = MxConstants.DATETIME_NULL
                    .OperatorName = String.Empty
                    .RegisterNumber = Int32.MinValue
                    .ShiftNumber = Int64.MinValue
                    .TransactionCashDepositID = Int64.MinValue
                    .Authorised = Int32.MinValue
                    .CloseDateText = String.Empty
                End With
            End If
            Return _empty
        End Get
    End Property
#End Region
    ''' <summary>
    ''' Provides a textual representation of this object. Useful for debugging.
    ''' </summary>
    Public Overrides Function ToString() As String
        ' Values are read through Items, which rebuilds the snapshot if a setter cleared it;
        ' If(..., "null") prints null only for Nothing strings, and the empty "{1:}" format leaves
        ' each value's default text.
        Dim buf As StringBuilder = New StringBuilder()
        buf.Append("[TransactionCashDepositSummary:")
        buf.AppendFormat(" {0}='{1:}'", "Type", If(Items("Type"), "null"))
        buf.AppendFormat(" {0}='{1:}'", "CloseDate", If(Items("CloseDate"), "null"))
        buf.AppendFormat(" {0}='{1:}'", "OperatorName", If(Items("OperatorName"), "null"))
        buf.AppendFormat(" {0}='{1:}'", "RegisterNumber", If(Items("RegisterNumber"), "null"))
        buf.AppendFormat(" {0}='{1:}'", "ShiftNumber", If(Items("ShiftNumber"), "null"))
        buf.AppendFormat(" {0}='{1:}'", "TransactionCashDepositID", If(Items("TransactionCashDepositID"), "null"))
        buf.AppendFormat(" {0}='{1:}'", "Authorised", If(Items("Authorised"), "null"))
        buf.AppendFormat(" {0}='{1:}'", "CloseDateText", If(Items("CloseDateText"), "null"))
        buf.Append("]")
        Return buf.ToString()
    End Function

End Class
