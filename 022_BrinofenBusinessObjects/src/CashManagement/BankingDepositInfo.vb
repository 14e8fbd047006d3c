' Holds one banking deposit record as thirteen typed fields and exposes them three ways: as
' properties, as a name-to-value dictionary (Items), and as reflected property metadata
' (PropertyInformation). Instances are filled from explicit constructor arguments, from the
' current row of an IDataReader, from an IDictionary keyed by the same names, or field by field
' through the setters. Every setter discards the cached Items dictionary, so the next read
' rebuilds it from the current fields. BankingDepositInfoList reads all rows of a reader into
' instances and can pass the list back to a reader built from PropertyInformation, so the property
' names and their order tie these pieces together.
Imports System.Data
Imports Brinofen.BusinessObjects.Common
Imports System.Collections.Generic


Namespace CashManagement
    ''' <summary>
    ''' Marked serializable, so all instance fields travel with the object, including the cached
    ''' _items dictionary; the Items property itself is excluded from XML serialization.
    ''' </summary>
    <Serializable()>
    Public Class BankingDepositInfo
        Inherits MxBusinessObject


#Region " Fields "
        <DebuggerBrowsable(DebuggerBrowsableState.Never)> _
        Private _sequence As Int32
        <DebuggerBrowsable(DebuggerBrowsableState.Never)> _
        Private _entity As String
        <DebuggerBrowsable(DebuggerBrowsableState.Never)> _
        Private _deposit As Double
        <DebuggerBrowsable(DebuggerBrowsableState.Never)> _
        Private _expectedDeposit As Double
        ''' <summary>
        ''' Stored exactly as supplied; nothing in this class derives it from Deposit and
        ''' ExpectedDeposit, so any relationship among the three is up to the code that sets them.
        ''' </summary>
        <DebuggerBrowsable(DebuggerBrowsableState.Never)> _
        Private _variance As Double
        <DebuggerBrowsable(DebuggerBrowsableState.Never)> _
        Private _bagNo As String
        <DebuggerBrowsable(DebuggerBrowsableState.Never)> _
        Private _giroNo As String
        <DebuggerBrowsable(DebuggerBrowsableState.Never)> _
        Private _manager1 As String
        <DebuggerBrowsable(DebuggerBrowsableState.Never)> _
        Private _witness1 As String
        <DebuggerBrowsable(DebuggerBrowsableState.Never)> _
        Private _outerBagNo As String
        <DebuggerBrowsable(DebuggerBrowsableState.Never)> _
        Private _dateCollected As Date
        <DebuggerBrowsable(DebuggerBrowsableState.Never)> _
        Private _manager2 As String
        <DebuggerBrowsable(DebuggerBrowsableState.Never)> _
        Private _witness2 As String
#End Region

#Region " Properties "


        Public Property Sequence As Int32
            Get
                Return _sequence
            End Get
            Set(value As Int32)
                _sequence = value
                ' Clearing the cache keeps Items in step with the fields. For example, if Deposit
                ' is set to 150 after Items was read, the next Items call rebuilds the dictionary
                ' and reports 150 instead of the old value. Every setter below does the same.
                _items = Nothing
            End Set
        End Property

        Public Property Entity As String
            Get
                Return _entity
            End Get
            Set(value As String)
                _entity = value
                _items = Nothing
            End Set
        End Property


        Public Property Deposit As Double
            Get
                Return _deposit
            End Get
            Set(value As Double)
                _deposit = value
                _items = Nothing
            End Set
        End Property


        Public Property ExpectedDeposit As Double
            Get
                Return _expectedDeposit
            End Get
            Set(value As Double)
                _expectedDeposit = value
                _items = Nothing
            End Set
        End Property


        Public Property Variance As Double
            Get
                Return _variance
            End Get
            Set(value As Double)
                _variance = value
                _items = Nothing
            End Set
        End Property


        Public Property BagNo As String
            Get
                Return _bagNo
            End Get
            Set(value As String)
                _bagNo = value
                _items = Nothing
            End Set
        End Property


        Public Property GiroNo As String
            Get
                Return _giroNo
            End Get
            Set(value As String)
                _giroNo = value
                _items = Nothing
            End Set
        End Property


        Public Property Manager1 As String
            Get
                Return _manager1
            End Get
            Set(value As String)
                _manager1 = value
                _items = Nothing
            End Set
        End Property


        Public Property Witness1 As String
            Get
                Return _witness1
            End Get
            Set(value As String)
                _witness1 = value
                _items = Nothing
            End Set
        End Property


        Public Property OuterBagNo As String
            Get
                Return _outerBagNo
            End Get
            Set(value As String)
                _outerBagNo = value
                _items = Nothing
            End Set
        End Property


        Public Property DateCollected As Date
            Get
                Return _dateCollected
            End Get
            Set(value As Date)
                _dateCollected = value
                _items = Nothing
            End Set
        End Property


        Public Property Manager2 As String
            Get
                Return _manager2
            End Get
            Set(value As String)
                _manager2 = value
                _items = Nothing
            End Set
        End Property


        Public Property Witness2 As String
            Get
                Return _witness2
            End Get
            Set(value As String)
                _witness2 = value
                _items = Nothing
            End Set
        End Property


#End Region

#Region " Constructors/Finalizers "
        Public Sub New()
        End Sub

        ''' <summary>
        ''' Assigns fields directly rather than through the setters; a new instance has no cache
        ''' yet, so Items is still built fresh on first access.
        ''' </summary>
        Public Sub New(ByVal sequence As Int32, ByVal entity As String, ByVal deposit As Double, ByVal expectedDeposit As Double, ByVal variance As Double, ByVal bagNo As String, ByVal giroNo As String, ByVal manager1 As String, ByVal witness1 As String, ByVal outerBagNo As String, ByVal dateCollected As Date, ByVal manager2 As String, ByVal witness2 As String)
            _sequence = sequence
            _entity = entity
            _deposit = deposit
            _expectedDeposit = expectedDeposit
            _variance = variance
            _bagNo = bagNo
            _giroNo = giroNo
            _manager1 = manager1
            _witness1 = witness1
            _outerBagNo = outerBagNo
            _dateCollected = dateCollected
            _manager2 = manager2
            _witness2 = witness2
        End Sub

#Region " Reader Constructor "
        ''' <summary>
        ''' Reads only the row the reader is already positioned on, so the caller must have called
        ''' Read first. Column names match the property names. Each call passes the value to use
        ''' when the column's value can't be taken: Int32.MinValue or Double.MinValue for numbers,
        ''' Nothing for strings and MxConstants.DATETIME_NULL for the date.
        ''' </summary>
        Public Sub New(ByVal reader As IDataReader, Optional ByVal closeAfterRead As Boolean = True)
            _sequence = RENVATEC.Utilities.MxDataUtility.TryGetValueFromReader(Of Int32)(reader, "Sequence", Int32.MinValue)
            _entity = RENVATEC.Utilities.MxDataUtility.TryGetValueFromReader(Of String)(reader, "Entity", Nothing)
            _deposit = RENVATEC.Utilities.MxDataUtility.TryGetValueFromReader(Of Double)(reader, "Deposit", Double.MinValue)
            _expectedDeposit = RENVATEC.Utilities.MxDataUtility.TryGetValueFromReader(Of Double)(reader, "ExpectedDeposit", Double.MinValue)
            _variance = RENVATEC.Utilities.MxDataUtility.TryGetValueFromReader(Of Double)(reader, "Variance", Double.MinValue)
            _bagNo = RENVATEC.Utilities.MxDataUtility.TryGetValueFromReader(Of String)(reader, "BagNo", Nothing)
            _giroNo = RENVATEC.Utilities.MxDataUtility.TryGetValueFromReader(Of String)(reader, "GiroNo", Nothing)
            _manager1 = RENVATEC.Utilities.MxDataUtility.TryGetValueFromReader(Of String)(reader, "Manager1", Nothing)
            _witness1 = RENVATEC.Utilities.MxDataUtility.TryGetValueFromReader(Of String)(reader, "Witness1", Nothing)
            _outerBagNo = RENVATEC.Utilities.MxDataUtility.TryGetValueFromReader(Of String)(reader, "OuterBagNo", Nothing)
            _dateCollected = RENVATEC.Utilities.MxDataUtility.TryGetValueFromReader(Of Date)(reader, "DateCollected", RENVATEC.Utilities.MxConstants.DATETIME_NULL)
            _manager2 = RENVATEC.Utilities.MxDataUtility.TryGetValueFromReader(Of String)(reader, "Manager2", Nothing)
            _witness2 = RENVATEC.Utilities.MxDataUtility.TryGetValueFromReader(Of String)(reader, "Witness2", Nothing)
            ' Closing defaults to true, which suits a single-row result; BankingDepositInfoList
            ' passes False so the reader stays open for the remaining rows.
            If closeAfterRead Then
                reader.Close()
            End If
        End Sub
#End Region

#Region " Dictionary Constructor "
        ''' <summary>
        ''' Uses the same keys as the reader constructor, but the string fallbacks here are
        ''' String.Empty instead of Nothing. As a result, a string property can be empty or null
        ''' depending on which constructor built the object. The dictionary is only read, not kept.
        ''' </summary>
        Public Sub New(ByVal dictionary As System.Collections.IDictionary)
            _sequence = RENVATEC.Utilities.MxDataUtility.TryGetValueFromDictionary(Of Int32)(dictionary, "Sequence", Int32.MinValue)
            _entity = RENVATEC.Utilities.MxDataUtility.TryGetValueFromDictionary(Of String)(dictionary, "Entity", String.Empty)
            _deposit = RENVATEC.Utilities.MxDataUtility.TryGetValueFromDictionary(Of Double)(dictionary, "Deposit", Double.MinValue)
            _expectedDeposit = RENVATEC.Utilities.MxDataUtility.TryGetValueFromDictionary(Of Double)(dictionary, "ExpectedDeposit", Double.MinValue)
            _variance = RENVATEC.Utilities.MxDataUtility.TryGetValueFromDictionary(Of Double)(dictionary, "Variance", Double.MinValue)
            _bagNo = RENVATEC.Utilities.MxDataUtility.TryGetValueFromDictionary(Of String)(dictionary, "BagNo", String.Empty)
            _giroNo = RENVATEC.Utilities.MxDataUtility.TryGetValueFromDictionary(Of String)(dictionary, "GiroNo", String.Empty)
            _manager1 = RENVATEC.Utilities.MxDataUtility.TryGetValueFromDictionary(Of String)(dictionary, "Manager1", String.Empty)
            _witness1 = RENVATEC.Utilities.MxDataUtility.TryGetValueFromDictionary(Of String)(dictionary, "Witness1", String.Empty)
            _outerBagNo = RENVATEC.Utilities.MxDataUtility.TryGetValueFromDictionary(Of String)(dictionary, "OuterBagNo", String.Empty)
            _dateCollected = RENVATEC.Utilities.MxDataUtility.TryGetValueFromDictionary(Of Date)(dictionary, "DateCollected", RENVATEC.Utilities.MxConstants.DATETIME_NULL)
            _manager2 = RENVATEC.Utilities.MxDataUtility.TryGetValueFromDictionary(Of String)(dictionary, "Manager2", String.Empty)
            _witness2 = RENVATEC.Utilities.MxDataUtility.TryGetValueFromDictionary(Of String)(dictionary, "Witness2", String.Empty)

        End Sub
#End Region


#End Region

#Region " Private Variables "
        ''' <summary>
        ''' Lazily built snapshot of the field values, keyed by property name; Nothing means it must
        ''' be rebuilt. Only the setters reset it, so assigning a private field directly after Items
        ''' has been read would leave the snapshot out of date.
        ''' </summary>
        Private _items As Dictionary(Of String, Object)
#End Region

#Region " IMxBusinessObjectMapping Members "

        ''' <summary>
        ''' Builds the dictionary on first access after construction or after any setter has run,
        ''' then returns that same instance until the next setter call. Keys are added in field
        ''' order. Value types such as Deposit and DateCollected are boxed at build time, so the
        ''' dictionary holds the values as they were then.
        ''' </summary>
        <Xml.Serialization.XmlIgnore()> _
        Public Overrides ReadOnly Property Items As Dictionary(Of String, Object)
            Get
                If _items Is Nothing Then
                    _items = New Dictionary(Of String, Object)
                    _items.Add("Sequence", _sequence)
                    _items.Add("Entity", _entity)
                    _items.Add("Deposit", _deposit)
                    _items.Add("ExpectedDeposit", _expectedDeposit)
                    _items.Add("Variance", _variance)
                    _items.Add("BagNo", _bagNo)
                    _items.Add("GiroNo", _giroNo)
                    _items.Add("Manager1", _manager1)
                    _items.Add("Witness1", _witness1)
                    _items.Add("OuterBagNo", _outerBagNo)
                    _items.Add("DateCollected", _dateCollected)
                    _items.Add("Manager2", _manager2)
                    _items.Add("Witness2", _witness2)
                End If
                Return _items
            End Get
        End Property

#End Region

#Region " Shared Properties "

        ''' <summary>
        ''' Lazily creates one shared placeholder whose fields hold the same markers the dictionary
        ''' constructor uses as fallbacks: MinValue numbers, empty strings and DATETIME_NULL. Every
        ''' call returns the same object, so changing one of its properties changes what every later
        ''' caller of Empty sees.
        ''' </summary>
        Public Shared ReadOnly Property [Empty] As BankingDepositInfo
            Get
                If _empty Is Nothing Then
                    _empty = New BankingDepositInfo
                    With _empty
                        .Sequence = Int32.MinValue
                        .Entity = String.Empty
                        .Deposit = Double.MinValue
                        .ExpectedDeposit = Double.MinValue
                        .Variance = Double.MinValue
                        .BagNo = String.Empty
                        .GiroNo = String.Empty
                        .Manager1 = String.Empty
                        .Witness1 = String.Empty
                        .OuterBagNo = String.Empty
                        .DateCollected = RENVATEC.Utilities.MxConstants.DATETIME_NULL
                        .Manager2 = String.Empty
                        .Witness2 = String.Empty
                    End With
                End If
                Return _empty
            End Get
        End Property
        <DebuggerBrowsable(DebuggerBrowsableState.Never)> _
        Private Shared _empty As BankingDepositInfo

#End Region

#Region " Property Information "

        ''' <summary>
        ''' Returns a new collection on each call, built by reflection in the same order as Items.
        ''' GetProperty returns Nothing for a name that no longer matches a public property, so
        ''' renaming a property means updating its string here too.
        ''' BankingDepositInfoList.CreateReader passes this collection to its reader.
        ''' </summary>
        Public Shared Function PropertyInformation() As RENVATEC.Utilities.PropertyInfoCollection
            Dim propertyInfo As New RENVATEC.Utilities.PropertyInfoCollection
            With GetType(BankingDepositInfo)
                propertyInfo.Add(.GetProperty("Sequence"))
                propertyInfo.Add(.GetProperty("Entity"))
                propertyInfo.Add(.GetProperty("Deposit"))
                propertyInfo.Add(.GetProperty("ExpectedDeposit"))
                propertyInfo.Add(.GetProperty("Variance"))
                propertyInfo.Add(.GetProperty("BagNo"))
                propertyInfo.Add(.GetProperty("GiroNo"))
                propertyInfo.Add(.GetProperty("Manager1"))
                propertyInfo.Add(.GetProperty("Witness1"))
                propertyInfo.Add(.GetProperty("OuterBagNo"))
                propertyInfo.Add(.GetProperty("DateCollected"))
                propertyInfo.Add(.GetProperty("Manager2"))
                propertyInfo.Add(.GetProperty("Witness2"))
            End With
            Return propertyInfo
        End Function

#End Region

    End Class

    '''<Summary>
    ''' List(Of ) Class
    ''' Used Whenever a call to the database will be returning a complete list of objects
    ''' Inherits from List(Of T) where T is the same type as the containing class, in this case BankingDepositInfo
    ''' </Summary>
    <Serializable()> _
    Public Class BankingDepositInfoList
        Inherits List(Of BankingDepositInfo)

#Region " Constructors "
        Public Sub New()
        End Sub

        ''' <summary>
        ''' Calls Read before each construction, so every item is built from its own row; a result
        ''' with no rows gives an empty list. Items are built with closeAfterRead set to False, and
        ''' the reader is closed once after the loop unless it is already closed.
        ''' </summary>
        Public Sub New(ByVal reader As IDataReader)
            Do While reader.Read
                Me.Add(New BankingDepositInfo(reader, False))
            Loop
            If Not reader.IsClosed Then reader.Close()
        End Sub

        ''' <summary>
        ''' Copies the current members into a new list typed as the base class. Adding or removing
        ''' entries in either list afterwards does not affect the other, though both refer to the
        ''' same objects.
        ''' </summary>
        Public Function ToBusinessObjectList() As List(Of MxBusinessObject)
            Return New List(Of MxBusinessObject)(Me.ToArray)
        End Function

        ''' <summary>
        ''' Hands the reader this list together with BankingDepositInfo.PropertyInformation, so any
        ''' change to that property collection changes what the reader receives.
        ''' </summary>
        Public Function CreateReader() As RENVATEC.Utilities.MxBusinessObjectDataReader(Of BankingDepositInfo)
            Return New RENVATEC.Utilities.MxBusinessObjectDataReader(Of BankingDepositInfo)(Me, BankingDepositInfo.PropertyInformation())
        End Function

#End Region

    End Class
End Namespace
