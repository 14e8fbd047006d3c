' Defines three data classes: a register confirmation record, a list of cash count lines, and the
' line class itself. Each object can be built from a data reader or a dictionary, and lines also
' from a data row. Each caches its field values in a lazily built Items dictionary that its
' setters clear, and offers a shared Empty instance holding MinValue or Nothing placeholders. The
' list sorts a copy of its lines, can recompute each line's total from the loose count, rolls and
' the attached Denomination, and sums the lines up to an optional cutoff code. SetDenominations
' has to run before totals are recomputed, because lines loaded from data carry only a
' denomination code and UpdateTotal skips any line with no Denomination.
Imports System.ComponentModel
Imports System.Text
Imports RENVATEC.Utilities
Imports Brinofen.Common.Domain
Imports Brinofen.Common.Utility

Namespace CashManagement

    ''' <summary>
    ''' A confirmation record with four persisted values, exposed through Items and
    ''' PropertyInformation under the same four names.
    ''' </summary>
    <Serializable()> _
    Public Class RegisterConfirmation
        Inherits MxBusinessObject

#Region " Private Methods "
        ''' <summary>
        ''' Lookup string for DisplayName; position 0 serves float number 1.
        ''' </summary>
        Private _floats As String = "ABCDEFGHIJKLMNOPQRSTUVWXYZ"
#End Region

#Region " Fields "
        <DebuggerBrowsable(DebuggerBrowsableState.Never)> _
        Private _registerConfirmationId As Integer?
        <DebuggerBrowsable(DebuggerBrowsableState.Never)> _
        Private _floatNumber As Integer
        <DebuggerBrowsable(DebuggerBrowsableState.Never)> _
        Private _bankingFloatCountId As Int64?
        <DebuggerBrowsable(DebuggerBrowsableState.Never)> _
        Private _confirmed As Boolean
        <DebuggerBrowsable(DebuggerBrowsableState.Never)> _
        Private Shared _empty As RegisterConfirmation
        ''' <summary>
        ''' Cache built by Items; each property setter resets it to Nothing so the next read
        ''' rebuilds it from the current fields.
        ''' </summary>
        Private _items As Dictionary(Of String, Object)
#End Region

#Region " Public Methods "

        ''' <summary>
        ''' Float numbers 1 to 26 map to one letter; any other value, including zero, negatives and
        ''' the Integer.MinValue placeholder of Empty, is shown as its digits. Example: FloatNumber
        ''' 3 reads index 2 and gives "C", while 27 gives "27".
        ''' </summary>
        Public ReadOnly Property DisplayName As String

            Get
                If FloatNumber <= 26 And FloatNumber > 0 Then
                    Return _floats(FloatNumber - 1)
                Else
                    Return FloatNumber.ToString
                End If
            End Get
        End Property

        ''' <summary>
        ''' ToString shows the same text as DisplayName, so lists and bound controls show the letter
        ''' or number.
        ''' </summary>
        Public Overrides Function ToString() As String
            Return DisplayName
        End Function

        ''' <summary>
        ''' Compares DisplayName text, not the numbers, so "10" sorts before "9" and numeric names
        ''' mix with letters in string order. Both arguments must be non-null.
        ''' </summary>
        Public Shared Function CompareByDisplayName(ByVal first As RegisterConfirmation, ByVal second As RegisterConfirmation) As Integer
            Return first.DisplayName.CompareTo(second.DisplayName)
        End Function
#End Region

#Region " Properties "
        Public Property RegisterConfirmationId As Integer?
            Get
                Return _registerConfirmationId
            End Get
            Set(ByVal value As Integer?)
                _registerConfirmationId = value
                ' Clearing the cache makes the next Items read pick up the new value; the other
                ' three setters do the same.
                _items = Nothing
            End Set
        End Property

        Public Property FloatNumber As Integer
            Get
                Return _floatNumber
            End Get
            Set(ByVal value As Integer)
                _floatNumber = value
                _items = Nothing
            End Set
        End Property

        Public Property BankingFloatCountId As Int64?
            Get
                Return _bankingFloatCountId
            End Get
            Set(ByVal value As Int64?)
                _bankingFloatCountId = value
                _items = Nothing
            End Set
        End Property

        Public Property Confirmed As Boolean
            Get
                Return _confirmed
            End Get
            Set(ByVal value As Boolean)
                _confirmed = value
                _items = Nothing
            End Set
        End Property
#End Region

#Region " Constructs "
        Public Sub New()
            MyBase.New()
        End Sub

        Public Sub New(ByVal registerConfirmationId As Integer?, ByVal floatNumber As Integer, ByVal bankingFloatCountId As Int64?, ByVal confirmed As Boolean)
            MyBase.New()
            Me._registerConfirmationId = registerConfirmationId
            Me._floatNumber = floatNumber
            Me._bankingFloatCountId = bankingFloatCountId
            Me._confirmed = confirmed
        End Sub

        ''' <summary>
        ''' Reads only the reader's current row and never calls Read, so the caller must position it
        ''' first. By default it closes the reader afterwards, which ends any loop over further
        ''' rows.
        ''' </summary>
        Public Sub New(ByVal reader As IDataReader, Optional ByVal closeAfterRead As Boolean = True)
            MyBase.New()
            Me._registerConfirmationId = MxDataUtility.TryGetValueFromReader(Of Integer?)(reader, "RegisterConfirmationId", Nothing)
            ' A missing FloatNumber becomes Integer.MinValue, the same placeholder Empty uses, so
            ' DisplayName then shows its digits.
            Me._floatNumber = MxDataUtility.TryGetValueFromReader(Of Integer)(reader, "FloatNumber", Integer.MinValue)
            Me._bankingFloatCountId = MxDataUtility.TryGetValueFromReader(Of Int64?)(reader, "BankingFloatCountId", Nothing)
            Me._confirmed = MxDataUtility.TryGetValueFromReader(Of Boolean)(reader, "Confirmed", False)
            If closeAfterRead Then reader.Close()
        End Sub

        ''' <summary>
        ''' Uses the same keys and the same fallback values as the reader constructor.
        ''' </summary>
        Public Sub New(ByVal dictionary As IDictionary)
            MyBase.New()
            Me._registerConfirmationId = MxDataUtility.TryGetValueFromDictionary(Of Integer?)(dictionary, "RegisterConfirmationId", Nothing)
            Me._floatNumber = MxDataUtility.TryGetValueFromDictionary(Of Integer)(dictionary, "FloatNumber", Integer.MinValue)
            Me._bankingFloatCountId = MxDataUtility.TryGetValueFromDictionary(Of Int64?)(dictionary, "BankingFloatCountId", Nothing)
            Me._confirmed = MxDataUtility.TryGetValueFromDictionary(Of Boolean)(dictionary, "Confirmed", False)
        End Sub

        <System.Xml.Serialization.XmlIgnore()> _
        Public Overrides ReadOnly Property Items As System.Collections.Generic.Dictionary(Of String, Object)
            Get
                ' Built on first access from the fields, not from the properties, and kept until a
                ' setter clears it. Constructors set fields directly, which is safe because the
                ' cache starts as Nothing.
                If _items Is Nothing Then
                    _items = New Dictionary(Of String, Object)
                    _items.Add("RegisterConfirmationId", _registerConfirmationId)
                    _items.Add("FloatNumber", _floatNumber)
                    _items.Add("BankingFloatCountId", _bankingFloatCountId)
                    _items.Add("Confirmed", _confirmed)
                End If
                Return _items
            End Get
        End Property

        Public Shared ReadOnly Property Empty As RegisterConfirmation
            Get
                ' Created once and shared. Every call returns the same instance, so setting one of
                ' its properties changes it for all callers.
                If _empty Is Nothing Then
                    _empty = New RegisterConfirmation()
                    With _empty
                        .RegisterConfirmationId = Nothing
                        .FloatNumber = Integer.MinValue
                        .BankingFloatCountId = Nothing
                        .Confirmed = False
                    End With
                End If
                Return _empty
            End Get
        End Property
#End Region

#Region " Public Operations "
        ''' <summary>
        ''' Lists the four persisted properties in the same order as the Items keys.
        ''' </summary>
        Public Overloads Shared Function PropertyInformation() As PropertyInfoCollection
            Dim info As New PropertyInfoCollection()
            Dim type As Type = GetType(RegisterConfirmation)
            info.Add(type.GetProperty("RegisterConfirmationId"))
            info.Add(type.GetProperty("FloatNumber"))
            info.Add(type.GetProperty("BankingFloatCountId"))
            info.Add(type.GetProperty("Confirmed"))
            Return info
        End Function
#End Region

    End Class

End Namespace

#Region "Class CashCountDetailList"
''' <summary>
''' A list of cash count lines with lookup by denomination code, merging by code, and totals that
''' can stop at a cutoff code.
''' </summary>
<Serializable> _
Public Class CashCountDetailList
    Inherits List(Of CashCountDetail)

#Region "Public Operations"
    '''<summary>
    ''' Set the denomination for each detail in the list with the correct denomination from the 
    ''' given denomination set.
    ''' </summary>
    '''<param name="dset">The denomination set to use.</param>
    Public Sub SetDenominations(ByVal dset As DenominationSet)
        ' Attaches each denomination in the set to the line whose code matches it. Lines with no
        ' matching denomination keep whatever Denomination they had. Denominations with no
        ' matching line are ignored.
        For Each den As Denomination In dset.Denominations
            If FindDetail(den.Code) IsNot Nothing Then
                FindDetail(den.Code).Denomination = den
            End If
        Next
    End Sub

    ''' <summary>
    ''' Linear scan that returns the first match, so if two lines share a code, only the earlier one
    ''' is found, here and in SetDenominations and AddByDenomination.
    ''' </summary>
    Public Function FindDetail(ByVal code As String) As CashCountDetail
        For Each detail As CashCountDetail In Me
            ' The comparison is case-sensitive. A detail with a Nothing code matches only a Nothing code.
            ' Detail codes are Nothing when loaded from a row or reader without that column.
            If String.Equals(detail.DenominationCode, code) Then Return detail
        Next
        Return Nothing
    End Function

    ''' <summary>
    ''' Each CalulateTotal overload routes to the two-argument form; this one sums every line and
    ''' recomputes each line first.
    ''' </summary>
    Public Overloads Function CalulateTotal() As Double
        Return CalulateTotal(Nothing, True)
    End Function

    Public Overloads Function CalulateTotal(denomCutOff As String) As Double
        Return CalulateTotal(denomCutOff, True)
    End Function

    ''' <summary>
    ''' Sums line totals in denomination order, stopping before the first line whose code equals
    ''' denomCutOff. Example: sorted lines with totals 100, 50 and 20 and a cutoff equal to the
    ''' second line's code return 100. If no line matches the cutoff, all lines are summed.
    ''' </summary>
    Public Overloads Function CalulateTotal(ByVal denomCutOff As String, ByVal updateLineTotal As Boolean) As Double
        Dim total As Double = 0

        ' Sorting a copy leaves this list's own order unchanged for callers.
        Dim sortedDetails As New List(Of CashCountDetail)(Me)
        sortedDetails.Sort(AddressOf CompareByDenominationCodeAsc)

        For Each detail As CashCountDetail In sortedDetails
            ' The cutoff line itself is left out, and so is every line after it. Nothing or an
            ' empty cutoff disables the check.
            If Not String.IsNullOrEmpty(denomCutOff) AndAlso detail.DenominationCode = denomCutOff Then Exit For
            ' When true, each summed line's stored Total is overwritten by UpdateTotal. Lines
            ' after the cutoff are not touched.
            If updateLineTotal Then
                detail.UpdateTotal()
            End If
            total += detail.Total
        Next

        Return total
    End Function


    Public Overloads Function CalulateTotal(ByVal updateLineTotal As Boolean) As Double
        Return CalulateTotal(Nothing, updateLineTotal)
    End Function

    ''' <summary>
    ''' Orders lines by their attached Denomination objects rather than by DenominationCode, so the
    ''' order depends on SetDenominations having run.
    ''' </summary>
    Private Function CompareByDenominationCodeAsc(ByVal x As CashCountDetail, ByVal y As CashCountDetail) As Integer
        ' ascending denomination sort: large dominations to small denominations, - 100s, 50s, 20s, etc...
        Dim comparer As New DenominationComparer()
        Return comparer.Compare(x.Denomination, y.Denomination)
    End Function

    ''' <summary>
    ''' Adds the counts and totals of each incoming line to the line here with the same code.
    ''' Incoming lines whose code has no match here are dropped, not appended.
    ''' </summary>
    Public Sub AddByDenomination(ByVal detailsToAdd As CashCountDetailList)
        For Each detailToAdd As CashCountDetail In detailsToAdd
            Dim matchingDetail As CashCountDetail = FindDetail(detailToAdd.DenominationCode)
            If matchingDetail IsNot Nothing Then
                matchingDetail.Rolls += detailToAdd.Rolls
                matchingDetail.Loose += detailToAdd.Loose
                ' The stored totals are added as they are, not recomputed, so the merged Total
                ' matches Rolls and Loose only if both inputs were already up to date.
                matchingDetail.Total += detailToAdd.Total
            End If
        Next
    End Sub
#End Region

#Region "Constructs"
    Public Sub New()
        MyBase.New()
    End Sub
    '''<summary>
    ''' Constructs a new list with data from the given reader.
    ''' </summary>
    '''<param name="reader">A IDataReader of the list of objects to be constructed.</param>
    '''<param name="closeAfterRead">Indicates whether or not to close the reader after
    '''the data has been ready. (Default = <see langword="True"/>)</param>
    Public Sub New(ByVal reader As IDataReader, Optional ByVal closeAfterRead As Boolean = True)
        ' Builds one line for each remaining row, starting from the reader's current position.
        While reader.Read
            ' False keeps the reader open, so the loop can go on to the next row.
            Me.Add(New CashCountDetail(reader, False))
        End While

        ' Closes the reader once, after all rows are read, unless the caller asked to keep it open
        ' or it is already closed.
        If Not reader.IsClosed AndAlso closeAfterRead Then
            reader.Close()
        End If
    End Sub
    '''<summary>
    ''' Constructs a new list with data from the given table.
    ''' </summary>
    Public Sub New(ByVal table As DataTable)
        ' Row-built lines leave DenominationCode as Nothing when the column is absent.
        For Each row As DataRow In table.Rows
            Me.Add(New CashCountDetail(row))
        Next
    End Sub
#End Region

#Region "CashCountDetails To EntityBase and MxBusinessObjectDataReader Conversions"
    ''' <summary>
    ''' Converts the CashCountDetailListinto a list of EntityBase
    ''' </summary>
    Public Function ToBaseList() As List(Of EntityBase)
        ' A new list holding the same line objects, so changes to a line are seen through both
        ' lists.
        Return New List(Of EntityBase)(Me.ToArray())
    End Function
    ''' <summary>
    ''' Creates a MxBusinessObjectDataReader from the ReaderPropertyInformation function of 
    ''' the CashCountDetail
    ''' </summary>
    Public Function CreateReader() As MxBusinessObjectDataReader(Of CashCountDetail)
        ' Exposes this list as a data reader over the six persisted CashCountDetail properties.
        Return New MxBusinessObjectDataReader(Of CashCountDetail)(Me, CashCountDetail.ReaderPropertyInformation())
    End Function
#End Region

End Class
#End Region

#Region "Class CashCountDetail"
''' <summary>
''' One denomination line of a cash count: loose pieces, rolls, and a Total that can be recomputed
''' once a Denomination is attached.
''' </summary>
<Serializable> _
Public Class CashCountDetail
    Inherits EntityBase

#Region "Calculated Values"
    ''' <summary>
    ''' Recalculates the total based on the numbers of loose and rolls.  If the 
    ''' denomination has not been set, <see cref="Total"/> will not be updated.  Also, not the total
    ''' assumes the currency is a multiple of dollars.
    ''' </summary>
    Public Sub UpdateTotal()
        If Denomination Is Nothing Then Exit Sub
        ' Loose pieces plus rolls times pieces per roll, each multiplied by the value and divided
        ' by Multiplier. Example: Loose 3, Value 25, Rolls 2, NumInRole 40 and Multiplier 100 give
        ' (75 + 2000) / 100 = 20.75. The division yields a Double, so fractions are kept.
        Total = ((Loose * Denomination.Value) + (Rolls * Denomination.NumInRole * Denomination.Value)) / Denomination.Multiplier
    End Sub

#End Region

#Region "Properties"
    ''' <summary>
    ''' The Denomination is not part of Items, ToString or PropertyInformation, so the persistence
    ''' paths here never carry it. It is set by SetDenominations or directly, and its setter raises
    ''' no change notification.
    ''' </summary>
    Private _denomination As Denomination
    <DebuggerBrowsable(DebuggerBrowsableState.Never)> _
    Private _transactionCashCountDetailID As Int64
    <DebuggerBrowsable(DebuggerBrowsableState.Never)> _
    Private _transactionCashCountID As Int64
    <DebuggerBrowsable(DebuggerBrowsableState.Never)> _
    Private _denominationCode As String
    <DebuggerBrowsable(DebuggerBrowsableState.Never)> _
    Private _loose As Integer
    <DebuggerBrowsable(DebuggerBrowsableState.Never)> _
    Private _rolls As Integer
    <DebuggerBrowsable(DebuggerBrowsableState.Never)> _
    Private _total As Double

    Public Property Denomination As Denomination
        Get
            Return _denomination
        End Get
        Set(ByVal value As Denomination)
            _denomination = value
        End Set
    End Property

    Public ReadOnly Property DenominationDisplayValue As String
        Get
            If _denomination Is Nothing Then
                Return ""
            Else
                Return _denomination.DisplayValue
            End If
        End Get
    End Property

    Public Overridable Property TransactionCashCountDetailID As Int64
        Get
            Return _transactionCashCountDetailID
        End Get
        Set(ByVal value As Int64)
            ' Raises PropertyChanged only when the value actually differs, but clears the Items
            ' cache on every set. The other persisted setters follow the same pattern.
            If _transactionCashCountDetailID <> value Then
                _transactionCashCountDetailID = value
                OnPropertyChanged("TransactionCashCountDetailID")
            End If
            _items = Nothing
        End Set
    End Property

    Public Overridable Property TransactionCashCountID As Int64
        Get
            Return _transactionCashCountID
        End Get
        Set(ByVal value As Int64)
            If _transactionCashCountID <> value Then
                _transactionCashCountID = value
                OnPropertyChanged("TransactionCashCountID")
            End If
            _items = Nothing
        End Set
    End Property

    Public Overridable Property DenominationCode As String
        Get
            Return _denominationCode
        End Get
        Set(ByVal value As String)
            ' VB string comparison treats Nothing and an empty string as equal, so changing one to
            ' the other counts as no change and the field keeps its old value.
            If _denominationCode <> value Then
                _denominationCode = value
                OnPropertyChanged("DenominationCode")
            End If
            _items = Nothing
        End Set
    End Property

    Public Overridable Property Loose As Integer
        Get
            Return _loose
        End Get
        Set(ByVal value As Integer)
            If _loose <> value Then
                _loose = value
                OnPropertyChanged("Loose")
            End If
            _items = Nothing
        End Set
    End Property

    Public Overridable Property Rolls As Integer
        Get
            Return _rolls
        End Get
        Set(ByVal value As Integer)
            If _rolls <> value Then
                _rolls = value
                OnPropertyChanged("Rolls")
            End If
            _items = Nothing
        End Set
    End Property

    Public Overridable Property Total As Double
        Get
            Return _total
        End Get
        Set(ByVal value As Double)
            If _total <> value Then
                _total = value
                OnPropertyChanged("Total")
            End If
            _items = Nothing
        End Set
    End Property

    ''' <summary>
    ''' Cache built by Items and cleared by each persisted setter.
    ''' </summary>
    Private _items As Dictionary(Of String, Object)
#End Region

#Region "Constructs"

    Public Sub New()
        MyBase.New()
    End Sub
    Public Sub New(ByVal transactionCashCountDetailID As Int64, ByVal transactionCashCountID As Int64, ByVal denominationCode As String, ByVal loose As Integer, ByVal rolls As Integer, ByVal total As Double)
        MyBase.New()
        Me._transactionCashCountDetailID = transactionCashCountDetailID
        Me._transactionCashCountID = transactionCashCountID
        Me._denominationCode = denominationCode
        Me._loose = loose
        Me._rolls = rolls
        Me._total = total
    End Sub

    ''' <summary>
    ''' Missing numeric columns fall back to each type's MinValue, and a missing code falls back to
    ''' Nothing.
    ''' </summary>
    Public Sub New(ByVal row As DataRow)
        MyBase.New()
        Me._transactionCashCountDetailID = MxDataUtility.TryGetValueFromRow(Of Int64)(row, "TransactionCashCountDetailID", Int64.MinValue)
        Me._transactionCashCountID = MxDataUtility.TryGetValueFromRow(Of Int64)(row, "TransactionCashCountID", Int64.MinValue)
        Me._denominationCode = MxDataUtility.TryGetValueFromRow(Of String)(row, "DenominationCode", Nothing)
        Me._loose = MxDataUtility.TryGetValueFromRow(Of Integer)(row, "Loose", Integer.MinValue)
        Me._rolls = MxDataUtility.TryGetValueFromRow(Of Integer)(row, "Rolls", Integer.MinValue)
        Me._total = MxDataUtility.TryGetValueFromRow(Of Double)(row, "Total", Double.MinValue)
    End Sub

    ''' <summary>
    ''' Reads only the current row. The list constructor passes False so that the reader can keep
    ''' advancing.
    ''' </summary>
    Public Sub New(ByVal reader As IDataReader, Optional ByVal closeAfterRead As Boolean = True)
        MyBase.New()
        Me._transactionCashCountDetailID = MxDataUtility.TryGetValueFromReader(Of Int64)(reader, "TransactionCashCountDetailID", Int64.MinValue)
        Me._transactionCashCountID = MxDataUtility.TryGetValueFromReader(Of Int64)(reader, "TransactionCashCountID", Int64.MinValue)
        Me._denominationCode = MxDataUtility.TryGetValueFromReader(Of String)(reader, "DenominationCode", Nothing)
        Me._loose = MxDataUtility.TryGetValueFromReader(Of Integer)(reader, "Loose", Integer.MinValue)
        Me._rolls = MxDataUtility.TryGetValueFromReader(Of Integer)(reader, "Rolls", Integer.MinValue)
        Me._total = MxDataUtility.TryGetValueFromReader(Of Double)(reader, "Total", Double.MinValue)
        If closeAfterRead Then reader.Close()
    End Sub

    Public Sub New(ByVal dictionary As IDictionary)
        MyBase.New()
        Me._transactionCashCountDetailID = MxDataUtility.TryGetValueFromDictionary(Of Int64)(dictionary, "TransactionCashCountDetailID", Int64.MinValue)
        Me._transactionCashCountID = MxDataUtility.TryGetValueFromDictionary(Of Int64)(dictionary, "TransactionCashCountID", Int64.MinValue)
        ' Unlike the row and reader constructors, a missing code here becomes an empty string
        ' rather than Nothing.
        Me._denominationCode = MxDataUtility.TryGetValueFromDictionary(Of String)(dictionary, "DenominationCode", String.Empty)
        Me._loose = MxDataUtility.TryGetValueFromDictionary(Of Integer)(dictionary, "Loose", Integer.MinValue)
        Me._rolls = MxDataUtility.TryGetValueFromDictionary(Of Integer)(dictionary, "Rolls", Integer.MinValue)
        Me._total = MxDataUtility.TryGetValueFromDictionary(Of Double)(dictionary, "Total", Double.MinValue)
    End Sub

    <System.Xml.Serialization.XmlIgnore()> _
    Public Overrides ReadOnly Property Items As System.Collections.Generic.Dictionary(Of String, Object)
        Get
            ' Built from the fields on first access. Numeric values are boxed, so among the six
            ' entries only DenominationCode can hold Nothing.
            If _items Is Nothing Then
                _items = New Dictionary(Of String, Object)
                _items.Add("TransactionCashCountDetailID", _transactionCashCountDetailID)
                _items.Add("TransactionCashCountID", _transactionCashCountID)
                _items.Add("DenominationCode", _denominationCode)
                _items.Add("Loose", _loose)
                _items.Add("Rolls", _rolls)
                _items.Add("Total", _total)
            End If
            Return _items
        End Get
    End Property
    <DebuggerBrowsable(DebuggerBrowsableState.Never)> _
    Private Shared _empty As CashCountDetail
    Public Shared ReadOnly Property Empty As CashCountDetail
        Get
            ' A single shared instance filled through the setters, so changing it changes it for
            ' every caller.
            If _empty Is Nothing Then
                _empty = New CashCountDetail()
                With _empty
                    .TransactionCashCountDetailID = Int64.MinValue
                    .TransactionCashCountID = Int64.MinValue
                    .DenominationCode = String.Empty
                    .Loose = Integer.MinValue
                    .Rolls = Integer.MinValue
                    .Total = Double.MinValue
                End With
            End If
            Return _empty
        End Get
    End Property

#End Region

#Region "Public Operations"
    ''' <summary>
    ''' Reads the values through Items, so building the text can create the cache. A Nothing value
    ''' prints as null; for example, a line with no code shows DenominationCode='null'.
    ''' </summary>
    Public Overrides Function ToString() As String
        Dim builder As New System.Text.StringBuilder()

        builder.Append("[CashCountDetail:")
        builder.AppendFormat(" {0}='{1:}'", "TransactionCashCountDetailID", If(Items("TransactionCashCountDetailID"), "null"))
        builder.AppendFormat(" {0}='{1:}'", "TransactionCashCountID", If(Items("TransactionCashCountID"), "null"))
        builder.AppendFormat(" {0}='{1:}'", "DenominationCode", If(Items("DenominationCode"), "null"))
        builder.AppendFormat(" {0}='{1:}'", "Loose", If(Items("Loose"), "null"))
        builder.AppendFormat(" {0}='{1:}'", "Rolls", If(Items("Rolls"), "null"))
        builder.AppendFormat(" {0}='{1:}'", "Total", If(Items("Total"), "null"))
        builder.Append("]")
        Return builder.ToString()
    End Function

    ''' <summary>
    ''' Lists the six persisted properties in the same order as the Items keys; Denomination and
    ''' DenominationDisplayValue are left out.
    ''' </summary>
    Public Overloads Shared Function PropertyInformation() As PropertyInfoCollection
        Dim info As New PropertyInfoCollection()
        Dim type As Type = GetType(CashCountDetail)
        info.Add(type.GetProperty("TransactionCashCountDetailID"))
        info.Add(type.GetProperty("TransactionCashCountID"))
        info.Add(type.GetProperty("DenominationCode"))
        info.Add(type.GetProperty("Loose"))
        info.Add(type.GetProperty("Rolls"))
        info.Add(type.GetProperty("Total"))
        Return info
    End Function

    ''' <summary>
    ''' Returns the same six properties, and CreateReader uses them to define the reader's columns.
    ''' </summary>
    Public Overloads Shared Function ReaderPropertyInformation() As PropertyInfoCollection
        Return PropertyInformation()
    End Function


#End Region


End Class
#End Region
