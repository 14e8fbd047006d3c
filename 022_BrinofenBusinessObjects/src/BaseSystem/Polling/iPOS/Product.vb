' Represents one product record as a change-notifying entity that can be filled from a data
' reader, a dictionary or explicit arguments, and turned back into a name-to-value dictionary or
' XML bytes. The constructors write the backing fields directly. Each property setter compares the
' old and new values, calls OnPropertyChanged with the property name only when they differ, and
' clears the cached Items dictionary so that the next read rebuilds it from the current fields.
' Missing numbers are held as the MinValue of their type, and missing text as Nothing or
' String.Empty depending on the source; the shared Empty instance uses the same sentinels. The two
' PropertyInformation methods list the properties by name through reflection, and the reader list
' leaves out GenerateProductKey, just as the reader constructor does.
Imports System
Imports System.Data
Imports System.Linq
Imports System.Collections.Generic
Imports RENVATEC.Utilities
Imports Brinofen.Common.Domain
Imports System.Xml.Serialization

Namespace BaseSystem.Polling.iPOS
    ''' <summary>
    ''' Every public property is Overridable, so a subclass can intercept reads and writes. The
    ''' constructors assign the backing fields directly, so an override of a setter is never reached
    ''' while the object is being built.
    ''' </summary>
    <Serializable()> _
	Public Class Product
		Inherits EntityBase
		''' <summary>
		''' Has a single member with an explicit value of 1, so no member maps to the Integer
		''' default of 0.
		''' </summary>
		Public Enum MxType
			Discount = 1
		End Enum

        ''' <summary>
        ''' Hands the whole instance to the shared XML helper and copies its result into a new byte
        ''' array. Items is marked XmlIgnore, so the derived dictionary is not written alongside the
        ''' properties it mirrors.
        ''' </summary>
        Public Function Serialise() As Byte()
            Return Brinofen.Common.Serialization.SerializationHelper.XmlSerialise(Me).ToArray()
        End Function


#Region " Private Fields "
		''' <summary>
		''' Every backing field is hidden from the debugger's variable windows, so an inspected
		''' instance shows only the public properties, which return the same values.
		''' </summary>
		<DebuggerBrowsable(DebuggerBrowsableState.Never)> _
		Private _productKey As Integer
		<DebuggerBrowsable(DebuggerBrowsableState.Never)> _
        Private _entityID As Long
		<DebuggerBrowsable(DebuggerBrowsableState.Never)> _
		Private _description As String
		<DebuggerBrowsable(DebuggerBrowsableState.Never)> _
		Private _departmentKey As Integer
		<DebuggerBrowsable(DebuggerBrowsableState.Never)> _
		Private _script As String
		<DebuggerBrowsable(DebuggerBrowsableState.Never)> _
		Private _target As String
		<DebuggerBrowsable(DebuggerBrowsableState.Never)> _
		Private _tooltip As String
		<DebuggerBrowsable(DebuggerBrowsableState.Never)> _
		Private _productName As String
		<DebuggerBrowsable(DebuggerBrowsableState.Never)> _
		Private _productCode As String
		<DebuggerBrowsable(DebuggerBrowsableState.Never)> _
		Private _abbreviation As String
		<DebuggerBrowsable(DebuggerBrowsableState.Never)> _
		Private _productGroupKey As Integer
		<DebuggerBrowsable(DebuggerBrowsableState.Never)> _
		Private _active As Boolean
		<DebuggerBrowsable(DebuggerBrowsableState.Never)> _
		Private _child As Boolean
		<DebuggerBrowsable(DebuggerBrowsableState.Never)> _
		Private _qty As Integer
		<DebuggerBrowsable(DebuggerBrowsableState.Never)> _
		Private _price As Decimal
		<DebuggerBrowsable(DebuggerBrowsableState.Never)> _
		Private _cost As Decimal
		<DebuggerBrowsable(DebuggerBrowsableState.Never)> _
		Private _taxRate As Double
		<DebuggerBrowsable(DebuggerBrowsableState.Never)> _
		Private _variable As Boolean
		<DebuggerBrowsable(DebuggerBrowsableState.Never)> _
		Private _percentage As Boolean
		<DebuggerBrowsable(DebuggerBrowsableState.Never)> _
		Private _displayOrder As Integer
		<DebuggerBrowsable(DebuggerBrowsableState.Never)> _
		Private _barcode As String
		<DebuggerBrowsable(DebuggerBrowsableState.Never)> _
		Private _baseUnits As String
		<DebuggerBrowsable(DebuggerBrowsableState.Never)> _
		Private _amount As Double
		<DebuggerBrowsable(DebuggerBrowsableState.Never)> _
		Private _countFactor As Double
		<DebuggerBrowsable(DebuggerBrowsableState.Never)> _
		Private _countUnits As String
		<DebuggerBrowsable(DebuggerBrowsableState.Never)> _
		Private _yield As Double
		<DebuggerBrowsable(DebuggerBrowsableState.Never)> _
		Private _buildTo As Double
		<DebuggerBrowsable(DebuggerBrowsableState.Never)> _
		Private _autoOrder As Boolean
		<DebuggerBrowsable(DebuggerBrowsableState.Never)> _
		Private _salesItemID As Int64
		<DebuggerBrowsable(DebuggerBrowsableState.Never)> _
		Private _mxCode As Integer
		<DebuggerBrowsable(DebuggerBrowsableState.Never)> _
		Private _generateProductKey As Boolean
		<DebuggerBrowsable(DebuggerBrowsableState.Never)> _
		Private _isStyle As Boolean
		<DebuggerBrowsable(DebuggerBrowsableState.Never)> _
		Private _isProduct As Boolean
#End Region

#Region " Public Properties "

		''' <summary>
		''' All value-typed properties follow this setter pattern: notify and invalidate only on a
		''' real change, otherwise do nothing.
		''' </summary>
		Public Overridable Property ProductKey() As Integer
			Get
				Return Me._productKey
			End Get
			Set(ByVal value As Integer)
				' Boxing a value type with CObj never yields Nothing, so the two null branches are
				' always False and the test comes down to Not _productKey.Equals(value). Assigning
				' 5 when the field already holds 5 raises no notification and keeps the cache.
				If (CObj(Me._productKey) Is Nothing AndAlso CObj(value) IsNot Nothing) OrElse ((CObj(value) IsNot Nothing AndAlso Not Me._productKey.Equals(value)) OrElse (CObj(value) Is Nothing AndAlso CObj(Me._productKey) IsNot Nothing)) Then
					Me._productKey = value
					Me.OnPropertyChanged("ProductKey")

					' Items is a snapshot of the fields, so any accepted change must discard it;
					' without this line Items would keep returning the old ProductKey.
					Me._items = Nothing
				End If
			End Set
		End Property

		Public Overridable Property EntityID() As Int64
			Get
				Return Me._entityID
			End Get
			Set(ByVal value As Int64)
				If (CObj(Me._entityID) Is Nothing AndAlso CObj(value) IsNot Nothing) OrElse ((CObj(value) IsNot Nothing AndAlso Not Me._entityID.Equals(value)) OrElse (CObj(value) Is Nothing AndAlso CObj(Me._entityID) IsNot Nothing)) Then
					Me._entityID = value
					Me.OnPropertyChanged("EntityID")

					Me._items = Nothing
				End If
			End Set
		End Property

		''' <summary>
		''' String properties use the same pattern with real null checks, because a String field can
		''' actually be Nothing.
		''' </summary>
		Public Overridable Property Description() As String
			Get
				Return Me._description
			End Get
			Set(ByVal value As String)
				' The null checks come before Equals so that _description.Equals is never called
				' on Nothing. String.Equals is ordinal and case-sensitive, so changing "abc" to
				' "ABC" counts as a change and notifies. Going from Nothing to String.Empty also
				' notifies, because the two are not equal.
				If (Me._description Is Nothing AndAlso value IsNot Nothing) OrElse ((value IsNot Nothing AndAlso Not Me._description.Equals(value)) OrElse (value Is Nothing AndAlso Me._description IsNot Nothing)) Then
					Me._description = value
					Me.OnPropertyChanged("Description")

					Me._items = Nothing
				End If
			End Set
		End Property

		Public Overridable Property DepartmentKey() As Integer
			Get
				Return Me._departmentKey
			End Get
			Set(ByVal value As Integer)
				If (CObj(Me._departmentKey) Is Nothing AndAlso CObj(value) IsNot Nothing) OrElse ((CObj(value) IsNot Nothing AndAlso Not Me._departmentKey.Equals(value)) OrElse (CObj(value) Is Nothing AndAlso CObj(Me._departmentKey) IsNot Nothing)) Then
					Me._departmentKey = value
					Me.OnPropertyChanged("DepartmentKey")

					Me._items = Nothing
				End If
			End Set
		End Property

		Public Overridable Property Script() As String
			Get
				Return Me._script
			End Get
			Set(ByVal value As String)
				If (Me._script Is Nothing AndAlso value IsNot Nothing) OrElse ((value IsNot Nothing AndAlso Not Me._script.Equals(value)) OrElse (value Is Nothing AndAlso Me._script IsNot Nothing)) Then
					Me._script = value
					Me.OnPropertyChanged("Script")

					Me._items = Nothing
				End If
			End Set
		End Property

		Public Overridable Property Target() As String
			Get
				Return Me._target
			End Get
			Set(ByVal value As String)
				If (Me._target Is Nothing AndAlso value IsNot Nothing) OrElse ((value IsNot Nothing AndAlso Not Me._target.Equals(value)) OrElse (value Is Nothing AndAlso Me._target IsNot Nothing)) Then
					Me._target = value
					Me.OnPropertyChanged("Target")

					Me._items = Nothing
				End If
			End Set
		End Property

		Public Overridable Property Tooltip() As String
			Get
				Return Me._tooltip
			End Get
			Set(ByVal value As String)
				If (Me._tooltip Is Nothing AndAlso value IsNot Nothing) OrElse ((value IsNot Nothing AndAlso Not Me._tooltip.Equals(value)) OrElse (value Is Nothing AndAlso Me._tooltip IsNot Nothing)) Then
					Me._tooltip = value
					Me.OnPropertyChanged("Tooltip")

					Me._items = Nothing
				End If
			End Set
		End Property

		Public Overridable Property ProductName() As String
			Get
				Return Me._productName
			End Get
			Set(ByVal value As String)
				If (Me._productName Is Nothing AndAlso value IsNot Nothing) OrElse ((value IsNot Nothing AndAlso Not Me._productName.Equals(value)) OrElse (value Is Nothing AndAlso Me._productName IsNot Nothing)) Then
					Me._productName = value
					Me.OnPropertyChanged("ProductName")

					Me._items = Nothing
				End If
			End Set
		End Property

		Public Overridable Property ProductCode() As String
			Get
				Return Me._productCode
			End Get
			Set(ByVal value As String)
				If (Me._productCode Is Nothing AndAlso value IsNot Nothing) OrElse ((value IsNot Nothing AndAlso Not Me._productCode.Equals(value)) OrElse (value Is Nothing AndAlso Me._productCode IsNot Nothing)) Then
					Me._productCode = value
					Me.OnPropertyChanged("ProductCode")

					Me._items = Nothing
				End If
			End Set
		End Property

		Public Overridable Property Abbreviation() As String
			Get
				Return Me._abbreviation
			End Get
			Set(ByVal value As String)
				If (Me._abbreviation Is Nothing AndAlso value IsNot Nothing) OrElse ((value IsNot Nothing AndAlso Not Me._abbreviation.Equals(value)) OrElse (value Is Nothing AndAlso Me._abbreviation IsNot Nothing)) Then
					Me._abbreviation = value
					Me.OnPropertyChanged("Abbreviation")

					Me._items = Nothing
				End If
			End Set
		End Property

		Public Overridable Property ProductGroupKey() As Integer
			Get
				Return Me._productGroupKey
			End Get
			Set(ByVal value As Integer)
				If (CObj(Me._productGroupKey) Is Nothing AndAlso CObj(value) IsNot Nothing) OrElse ((CObj(value) IsNot Nothing AndAlso Not Me._productGroupKey.Equals(value)) OrElse (CObj(value) Is Nothing AndAlso CObj(Me._productGroupKey) IsNot Nothing)) Then
					Me._productGroupKey = value
					Me.OnPropertyChanged("ProductGroupKey")

					Me._items = Nothing
				End If
			End Set
		End Property

		''' <summary>
		''' For Boolean properties the only change that notifies is a flip between True and False;
		''' writing the current value again does nothing.
		''' </summary>
		Public Overridable Property Active() As Boolean
			Get
				Return Me._active
			End Get
			Set(ByVal value As Boolean)
				If (CObj(Me._active) Is Nothing AndAlso CObj(value) IsNot Nothing) OrElse ((CObj(value) IsNot Nothing AndAlso Not Me._active.Equals(value)) OrElse (CObj(value) Is Nothing AndAlso CObj(Me._active) IsNot Nothing)) Then
					Me._active = value
					Me.OnPropertyChanged("Active")

					Me._items = Nothing
				End If
			End Set
		End Property

		Public Overridable Property Child() As Boolean
			Get
				Return Me._child
			End Get
			Set(ByVal value As Boolean)
				If (CObj(Me._child) Is Nothing AndAlso CObj(value) IsNot Nothing) OrElse ((CObj(value) IsNot Nothing AndAlso Not Me._child.Equals(value)) OrElse (CObj(value) Is Nothing AndAlso CObj(Me._child) IsNot Nothing)) Then
					Me._child = value
					Me.OnPropertyChanged("Child")

					Me._items = Nothing
				End If
			End Set
		End Property

		Public Overridable Property Qty() As Integer
			Get
				Return Me._qty
			End Get
			Set(ByVal value As Integer)
				If (CObj(Me._qty) Is Nothing AndAlso CObj(value) IsNot Nothing) OrElse ((CObj(value) IsNot Nothing AndAlso Not Me._qty.Equals(value)) OrElse (CObj(value) Is Nothing AndAlso CObj(Me._qty) IsNot Nothing)) Then
					Me._qty = value
					Me.OnPropertyChanged("Qty")

					Me._items = Nothing
				End If
			End Set
		End Property

		''' <summary>
		''' Decimal.Equals compares numeric value and ignores scale, so assigning 1.00 over a stored
		''' 1.0 is treated as no change. The field keeps 1.0 and no notification is raised.
		''' </summary>
		Public Overridable Property Price() As Decimal
			Get
				Return Me._price
			End Get
			Set(ByVal value As Decimal)
				If (CObj(Me._price) Is Nothing AndAlso CObj(value) IsNot Nothing) OrElse ((CObj(value) IsNot Nothing AndAlso Not Me._price.Equals(value)) OrElse (CObj(value) Is Nothing AndAlso CObj(Me._price) IsNot Nothing)) Then
					Me._price = value
					Me.OnPropertyChanged("Price")

					Me._items = Nothing
				End If
			End Set
		End Property

		Public Overridable Property Cost() As Decimal
			Get
				Return Me._cost
			End Get
			Set(ByVal value As Decimal)
				If (CObj(Me._cost) Is Nothing AndAlso CObj(value) IsNot Nothing) OrElse ((CObj(value) IsNot Nothing AndAlso Not Me._cost.Equals(value)) OrElse (CObj(value) Is Nothing AndAlso CObj(Me._cost) IsNot Nothing)) Then
					Me._cost = value
					Me.OnPropertyChanged("Cost")

					Me._items = Nothing
				End If
			End Set
		End Property

		''' <summary>
		''' Double.Equals treats NaN as equal to NaN, so writing NaN over a stored NaN raises no
		''' notification, even though NaN = NaN is False.
		''' </summary>
		Public Overridable Property TaxRate() As Double
			Get
				Return Me._taxRate
			End Get
			Set(ByVal value As Double)
				If (CObj(Me._taxRate) Is Nothing AndAlso CObj(value) IsNot Nothing) OrElse ((CObj(value) IsNot Nothing AndAlso Not Me._taxRate.Equals(value)) OrElse (CObj(value) Is Nothing AndAlso CObj(Me._taxRate) IsNot Nothing)) Then
					Me._taxRate = value
					Me.OnPropertyChanged("TaxRate")

					Me._items = Nothing
				End If
			End Set
		End Property

		Public Overridable Property Variable() As Boolean
			Get
				Return Me._variable
			End Get
			Set(ByVal value As Boolean)
				If (CObj(Me._variable) Is Nothing AndAlso CObj(value) IsNot Nothing) OrElse ((CObj(value) IsNot Nothing AndAlso Not Me._variable.Equals(value)) OrElse (CObj(value) Is Nothing AndAlso CObj(Me._variable) IsNot Nothing)) Then
					Me._variable = value
					Me.OnPropertyChanged("Variable")

					Me._items = Nothing
				End If
			End Set
		End Property

		Public Overridable Property Percentage() As Boolean
			Get
				Return Me._percentage
			End Get
			Set(ByVal value As Boolean)
				If (CObj(Me._percentage) Is Nothing AndAlso CObj(value) IsNot Nothing) OrElse ((CObj(value) IsNot Nothing AndAlso Not Me._percentage.Equals(value)) OrElse (CObj(value) Is Nothing AndAlso CObj(Me._percentage) IsNot Nothing)) Then
					Me._percentage = value
					Me.OnPropertyChanged("Percentage")

					Me._items = Nothing
				End If
			End Set
		End Property

		Public Overridable Property DisplayOrder() As Integer
			Get
				Return Me._displayOrder
			End Get
			Set(ByVal value As Integer)
				If (CObj(Me._displayOrder) Is Nothing AndAlso CObj(value) IsNot Nothing) OrElse ((CObj(value) IsNot Nothing AndAlso Not Me._displayOrder.Equals(value)) OrElse (CObj(value) Is Nothing AndAlso CObj(Me._displayOrder) IsNot Nothing)) Then
					Me._displayOrder = value
					Me.OnPropertyChanged("DisplayOrder")

					Me._items = Nothing
				End If
			End Set
		End Property

		Public Overridable Property Barcode() As String
			Get
				Return Me._barcode
			End Get
			Set(ByVal value As String)
				If (Me._barcode Is Nothing AndAlso value IsNot Nothing) OrElse ((value IsNot Nothing AndAlso Not Me._barcode.Equals(value)) OrElse (value Is Nothing AndAlso Me._barcode IsNot Nothing)) Then
					Me._barcode = value
					Me.OnPropertyChanged("Barcode")

					Me._items = Nothing
				End If
			End Set
		End Property

		Public Overridable Property BaseUnits() As String
			Get
				Return Me._baseUnits
			End Get
			Set(ByVal value As String)
				If (Me._baseUnits Is Nothing AndAlso value IsNot Nothing) OrElse ((value IsNot Nothing AndAlso Not Me._baseUnits.Equals(value)) OrElse (value Is Nothing AndAlso Me._baseUnits IsNot Nothing)) Then
					Me._baseUnits = value
					Me.OnPropertyChanged("BaseUnits")

					Me._items = Nothing
				End If
			End Set
		End Property

		Public Overridable Property Amount() As Double
			Get
				Return Me._amount
			End Get
			Set(ByVal value As Double)
				If (CObj(Me._amount) Is Nothing AndAlso CObj(value) IsNot Nothing) OrElse ((CObj(value) IsNot Nothing AndAlso Not Me._amount.Equals(value)) OrElse (CObj(value) Is Nothing AndAlso CObj(Me._amount) IsNot Nothing)) Then
					Me._amount = value
					Me.OnPropertyChanged("Amount")

					Me._items = Nothing
				End If
			End Set
		End Property

		Public Overridable Property CountFactor() As Double
			Get
				Return Me._countFactor
			End Get
			Set(ByVal value As Double)
				If (CObj(Me._countFactor) Is Nothing AndAlso CObj(value) IsNot Nothing) OrElse ((CObj(value) IsNot Nothing AndAlso Not Me._countFactor.Equals(value)) OrElse (CObj(value) Is Nothing AndAlso CObj(Me._countFactor) IsNot Nothing)) Then
					Me._countFactor = value
					Me.OnPropertyChanged("CountFactor")

					Me._items = Nothing
				End If
			End Set
		End Property

		Public Overridable Property CountUnits() As String
			Get
				Return Me._countUnits
			End Get
			Set(ByVal value As String)
				If (Me._countUnits Is Nothing AndAlso value IsNot Nothing) OrElse ((value IsNot Nothing AndAlso Not Me._countUnits.Equals(value)) OrElse (value Is Nothing AndAlso Me._countUnits IsNot Nothing)) Then
					Me._countUnits = value
					Me.OnPropertyChanged("CountUnits")

					Me._items = Nothing
				End If
			End Set
		End Property

		Public Overridable Property Yield() As Double
			Get
				Return Me._yield
			End Get
			Set(ByVal value As Double)
				If (CObj(Me._yield) Is Nothing AndAlso CObj(value) IsNot Nothing) OrElse ((CObj(value) IsNot Nothing AndAlso Not Me._yield.Equals(value)) OrElse (CObj(value) Is Nothing AndAlso CObj(Me._yield) IsNot Nothing)) Then
					Me._yield = value
					Me.OnPropertyChanged("Yield")

					Me._items = Nothing
				End If
			End Set
		End Property

		Public Overridable Property BuildTo() As Double
			Get
				Return Me._buildTo
			End Get
			Set(ByVal value As Double)
				If (CObj(Me._buildTo) Is Nothing AndAlso CObj(value) IsNot Nothing) OrElse ((CObj(value) IsNot Nothing AndAlso Not Me._buildTo.Equals(value)) OrElse (CObj(value) Is Nothing AndAlso CObj(Me._buildTo) IsNot Nothing)) Then
					Me._buildTo = value
					Me.OnPropertyChanged("BuildTo")

					Me._items = Nothing
				End If
			End Set
		End Property

		Public Overridable Property AutoOrder() As Boolean
			Get
				Return Me._autoOrder
			End Get
			Set(ByVal value As Boolean)
				If (CObj(Me._autoOrder) Is Nothing AndAlso CObj(value) IsNot Nothing) OrElse ((CObj(value) IsNot Nothing AndAlso Not Me._autoOrder.Equals(value)) OrElse (CObj(value) Is Nothing AndAlso CObj(Me._autoOrder) IsNot Nothing)) Then
					Me._autoOrder = value
					Me.OnPropertyChanged("AutoOrder")

					Me._items = Nothing
				End If
			End Set
		End Property

		''' <summary>
		''' Held as Int64; the reader and dictionary constructors use Int64.MinValue, not
		''' Int32.MinValue, as its missing-value sentinel.
		''' </summary>
		Public Overridable Property SalesItemID() As Int64
			Get
				Return Me._salesItemID
			End Get
			Set(ByVal value As Int64)
				If (CObj(Me._salesItemID) Is Nothing AndAlso CObj(value) IsNot Nothing) OrElse ((CObj(value) IsNot Nothing AndAlso Not Me._salesItemID.Equals(value)) OrElse (CObj(value) Is Nothing AndAlso CObj(Me._salesItemID) IsNot Nothing)) Then
					Me._salesItemID = value
					Me.OnPropertyChanged("SalesItemID")

					Me._items = Nothing
				End If
			End Set
		End Property

		Public Overridable Property MxCode() As Integer
			Get
				Return Me._mxCode
			End Get
			Set(ByVal value As Integer)
				If (CObj(Me._mxCode) Is Nothing AndAlso CObj(value) IsNot Nothing) OrElse ((CObj(value) IsNot Nothing AndAlso Not Me._mxCode.Equals(value)) OrElse (CObj(value) Is Nothing AndAlso CObj(Me._mxCode) IsNot Nothing)) Then
					Me._mxCode = value
					Me.OnPropertyChanged("MxCode")

					Me._items = Nothing
				End If
			End Set
		End Property

		''' <summary>
		''' This property is listed by PropertyInformation and read by the dictionary constructor.
		''' The reader constructor never sets it, so a product built from a reader always starts
		''' with it False.
		''' </summary>
		Public Overridable Property GenerateProductKey() As Boolean
			Get
				Return Me._generateProductKey
			End Get
			Set(ByVal value As Boolean)
				If (CObj(Me._generateProductKey) Is Nothing AndAlso CObj(value) IsNot Nothing) OrElse ((CObj(value) IsNot Nothing AndAlso Not Me._generateProductKey.Equals(value)) OrElse (CObj(value) Is Nothing AndAlso CObj(Me._generateProductKey) IsNot Nothing)) Then
					Me._generateProductKey = value
					Me.OnPropertyChanged("GenerateProductKey")

					Me._items = Nothing
				End If
			End Set
		End Property

		Public Overridable Property IsStyle() As Boolean
			Get
				Return Me._isStyle
			End Get
			Set(ByVal value As Boolean)
				If (CObj(Me._isStyle) Is Nothing AndAlso CObj(value) IsNot Nothing) OrElse ((CObj(value) IsNot Nothing AndAlso Not Me._isStyle.Equals(value)) OrElse (CObj(value) Is Nothing AndAlso CObj(Me._isStyle) IsNot Nothing)) Then
					Me._isStyle = value
					Me.OnPropertyChanged("IsStyle")

					Me._items = Nothing
				End If
			End Set
		End Property

		Public Overridable Property IsProduct() As Boolean
			Get
				Return Me._isProduct
			End Get
			Set(ByVal value As Boolean)
				If (CObj(Me._isProduct) Is Nothing AndAlso CObj(value) IsNot Nothing) OrElse ((CObj(value) IsNot Nothing AndAlso Not Me._isProduct.Equals(value)) OrElse (CObj(value) Is Nothing AndAlso CObj(Me._isProduct) IsNot Nothing)) Then
					Me._isProduct = value
					Me.OnPropertyChanged("IsProduct")

					Me._items = Nothing
				End If
			End Set
		End Property

#End Region 'Public Properties

		''' <summary>
		''' Leaves every field at its language default (0, False, Nothing), not at the MinValue
		''' sentinels that Empty and the other constructors use. A new Product() therefore differs
		''' from Product.Empty. The parameterless form is also what XmlSerializer needs to create
		''' instances.
		''' </summary>
		Public Sub New()
		End Sub

		''' <summary>
		''' Assigns all 33 fields in declaration order without calling the setters. No change
		''' notifications fire, and _items stays Nothing until Items is first read.
		''' </summary>
		Public Sub New(ByVal productKey As Integer, ByVal entityID As Int64, ByVal description As String, ByVal departmentKey As Integer, ByVal script As String, ByVal target As String, ByVal tooltip As String, ByVal productName As String, ByVal productCode As String, ByVal abbreviation As String, ByVal productGroupKey As Integer, ByVal active As Boolean, ByVal child As Boolean, ByVal qty As Integer, ByVal price As Decimal, ByVal cost As Decimal, ByVal taxRate As Double, ByVal variable As Boolean, ByVal percentage As Boolean, ByVal displayOrder As Integer, ByVal barcode As String, ByVal baseUnits As String, ByVal amount As Double, ByVal countFactor As Double, ByVal countUnits As String, ByVal [yield] As Double, ByVal buildTo As Double, ByVal autoOrder As Boolean, ByVal salesItemID As Int64, ByVal mxCode As Integer, ByVal generateProductKey As Boolean, ByVal isStyle As Boolean, ByVal isProduct As Boolean)
			Me._productKey = productKey
			Me._entityID = entityID
			Me._description = description
			Me._departmentKey = departmentKey
			Me._script = script
			Me._target = target
			Me._tooltip = tooltip
			Me._productName = productName
			Me._productCode = productCode
			Me._abbreviation = abbreviation
			Me._productGroupKey = productGroupKey
			Me._active = active
			Me._child = child
			Me._qty = qty
			Me._price = price
			Me._cost = cost
			Me._taxRate = taxRate
			Me._variable = variable
			Me._percentage = percentage
			Me._displayOrder = displayOrder
			Me._barcode = barcode
			Me._baseUnits = baseUnits
			Me._amount = amount
			Me._countFactor = countFactor
			Me._countUnits = countUnits
			' Yield is a reserved word in Visual Basic, so the parameter name is bracketed in both
			' the signature and this use.
			Me._yield = [yield]
			Me._buildTo = buildTo
			Me._autoOrder = autoOrder
			Me._salesItemID = salesItemID
			Me._mxCode = mxCode
			Me._generateProductKey = generateProductKey
			Me._isStyle = isStyle
			Me._isProduct = isProduct
		End Sub

		''' <summary>
		''' The single-argument form always closes the reader after reading, so it suits a reader
		''' that yields one row.
		''' </summary>
		Public Sub New(ByVal reader As IDataReader)
			Me.New(reader, True)
		End Sub

		''' <summary>
		''' Each field is looked up by column name through MxDataUtility, with the third argument as
		''' its fallback. Passing False for closeAfterRead leaves the reader open, so a caller can
		''' build one Product per row inside its own Read loop.
		''' </summary>
		Public Sub New(ByVal reader As IDataReader, ByVal closeAfterRead As Boolean)
			Me._productKey = MxDataUtility.TryGetValueFromReader(Of Integer)(reader, "ProductKey", Int32.MinValue)
			Me._entityID = MxDataUtility.TryGetValueFromReader(Of Int64)(reader, "EntityID", Int64.MinValue)
			' Text columns fall back to Nothing here, while the dictionary constructor uses
			' String.Empty. The same missing column therefore gives different values depending on
			' the source.
			Me._description = MxDataUtility.TryGetValueFromReader(Of String)(reader, "Description", Nothing)
			Me._departmentKey = MxDataUtility.TryGetValueFromReader(Of Integer)(reader, "DepartmentKey", Int32.MinValue)
			Me._script = MxDataUtility.TryGetValueFromReader(Of String)(reader, "Script", Nothing)
			Me._target = MxDataUtility.TryGetValueFromReader(Of String)(reader, "Target", Nothing)
			Me._tooltip = MxDataUtility.TryGetValueFromReader(Of String)(reader, "Tooltip", Nothing)
			Me._productName = MxDataUtility.TryGetValueFromReader(Of String)(reader, "ProductName", Nothing)
			Me._productCode = MxDataUtility.TryGetValueFromReader(Of String)(reader, "ProductCode", Nothing)
			Me._abbreviation = MxDataUtility.TryGetValueFromReader(Of String)(reader, "Abbreviation", Nothing)
			Me._productGroupKey = MxDataUtility.TryGetValueFromReader(Of Integer)(reader, "ProductGroupKey", Int32.MinValue)
			' Nothing converted to Boolean is False, so a missing Active column cannot be told
			' apart from a stored False.
			Me._active = MxDataUtility.TryGetValueFromReader(Of Boolean)(reader, "Active", Nothing)
			Me._child = MxDataUtility.TryGetValueFromReader(Of Boolean)(reader, "Child", Nothing)
			Me._qty = MxDataUtility.TryGetValueFromReader(Of Integer)(reader, "Qty", Int32.MinValue)
			' Decimal.MinValue marks a missing price. Code that sums or displays Price must check
			' for it, or the sentinel will flow into totals as a huge negative amount.
			Me._price = MxDataUtility.TryGetValueFromReader(Of Decimal)(reader, "Price", Decimal.MinValue)
			Me._cost = MxDataUtility.TryGetValueFromReader(Of Decimal)(reader, "Cost", Decimal.MinValue)
			Me._taxRate = MxDataUtility.TryGetValueFromReader(Of Double)(reader, "TaxRate", Double.MinValue)
			Me._variable = MxDataUtility.TryGetValueFromReader(Of Boolean)(reader, "Variable", Nothing)
			Me._percentage = MxDataUtility.TryGetValueFromReader(Of Boolean)(reader, "Percentage", Nothing)
			Me._displayOrder = MxDataUtility.TryGetValueFromReader(Of Integer)(reader, "DisplayOrder", Int32.MinValue)
			Me._barcode = MxDataUtility.TryGetValueFromReader(Of String)(reader, "Barcode", Nothing)
			Me._baseUnits = MxDataUtility.TryGetValueFromReader(Of String)(reader, "BaseUnits", Nothing)
			Me._amount = MxDataUtility.TryGetValueFromReader(Of Double)(reader, "Amount", Double.MinValue)
			Me._countFactor = MxDataUtility.TryGetValueFromReader(Of Double)(reader, "CountFactor", Double.MinValue)
			Me._countUnits = MxDataUtility.TryGetValueFromReader(Of String)(reader, "CountUnits", Nothing)
			Me._yield = MxDataUtility.TryGetValueFromReader(Of Double)(reader, "Yield", Double.MinValue)
			Me._buildTo = MxDataUtility.TryGetValueFromReader(Of Double)(reader, "BuildTo", Double.MinValue)
			Me._autoOrder = MxDataUtility.TryGetValueFromReader(Of Boolean)(reader, "AutoOrder", Nothing)
			Me._salesItemID = MxDataUtility.TryGetValueFromReader(Of Int64)(reader, "SalesItemID", Int64.MinValue)
			Me._mxCode = MxDataUtility.TryGetValueFromReader(Of Integer)(reader, "MxCode", Int32.MinValue)
			Me._isStyle = MxDataUtility.TryGetValueFromReader(Of Boolean)(reader, "IsStyle", Nothing)
			' GenerateProductKey is not read from the reader, in line with
			' ReaderPropertyInformation, so after this constructor it keeps its default of False.
			Me._isProduct = MxDataUtility.TryGetValueFromReader(Of Boolean)(reader, "IsProduct", Nothing)
			' Closing here ends the caller's use of the reader. With the single-argument
			' constructor, no further rows can be read after the first Product is built.
			If closeAfterRead Then
				reader.Close()
			End If
		End Sub

		''' <summary>
		''' Mirrors the reader constructor but takes values from an IDictionary by key. Text falls
		''' back to String.Empty instead of Nothing, and GenerateProductKey is read as well. Nothing
		''' is closed or disposed.
		''' </summary>
		Public Sub New(ByVal dictionary As IDictionary)
			Me._productKey = MxDataUtility.TryGetValueFromDictionary(Of Integer)(dictionary, "ProductKey", Int32.MinValue)
			Me._entityID = MxDataUtility.TryGetValueFromDictionary(Of Int64)(dictionary, "EntityID", Int64.MinValue)
			Me._description = MxDataUtility.TryGetValueFromDictionary(Of String)(dictionary, "Description", String.Empty)
			Me._departmentKey = MxDataUtility.TryGetValueFromDictionary(Of Integer)(dictionary, "DepartmentKey", Int32.MinValue)
			Me._script = MxDataUtility.TryGetValueFromDictionary(Of String)(dictionary, "Script", String.Empty)
			Me._target = MxDataUtility.TryGetValueFromDictionary(Of String)(dictionary, "Target", String.Empty)
			Me._tooltip = MxDataUtility.TryGetValueFromDictionary(Of String)(dictionary, "Tooltip", String.Empty)
			Me._productName = MxDataUtility.TryGetValueFromDictionary(Of String)(dictionary, "ProductName", String.Empty)
			Me._productCode = MxDataUtility.TryGetValueFromDictionary(Of String)(dictionary, "ProductCode", String.Empty)
			Me._abbreviation = MxDataUtility.TryGetValueFromDictionary(Of String)(dictionary, "Abbreviation", String.Empty)
			Me._productGroupKey = MxDataUtility.TryGetValueFromDictionary(Of Integer)(dictionary, "ProductGroupKey", Int32.MinValue)
			Me._active = MxDataUtility.TryGetValueFromDictionary(Of Boolean)(dictionary, "Active", Nothing)
			Me._child = MxDataUtility.TryGetValueFromDictionary(Of Boolean)(dictionary, "Child", Nothing)
			Me._qty = MxDataUtility.TryGetValueFromDictionary(Of Integer)(dictionary, "Qty", Int32.MinValue)
			Me._price = MxDataUtility.TryGetValueFromDictionary(Of Decimal)(dictionary, "Price", Decimal.MinValue)
			Me._cost = MxDataUtility.TryGetValueFromDictionary(Of Decimal)(dictionary, "Cost", Decimal.MinValue)
			Me._taxRate = MxDataUtility.TryGetValueFromDictionary(Of Double)(dictionary, "TaxRate", Double.MinValue)
			Me._variable = MxDataUtility.TryGetValueFromDictionary(Of Boolean)(dictionary, "Variable", Nothing)
			Me._percentage = MxDataUtility.TryGetValueFromDictionary(Of Boolean)(dictionary, "Percentage", Nothing)
			Me._displayOrder = MxDataUtility.TryGetValueFromDictionary(Of Integer)(dictionary, "DisplayOrder", Int32.MinValue)
			Me._barcode = MxDataUtility.TryGetValueFromDictionary(Of String)(dictionary, "Barcode", String.Empty)
			Me._baseUnits = MxDataUtility.TryGetValueFromDictionary(Of String)(dictionary, "BaseUnits", String.Empty)
			Me._amount = MxDataUtility.TryGetValueFromDictionary(Of Double)(dictionary, "Amount", Double.MinValue)
			Me._countFactor = MxDataUtility.TryGetValueFromDictionary(Of Double)(dictionary, "CountFactor", Double.MinValue)
			Me._countUnits = MxDataUtility.TryGetValueFromDictionary(Of String)(dictionary, "CountUnits", String.Empty)
			Me._yield = MxDataUtility.TryGetValueFromDictionary(Of Double)(dictionary, "Yield", Double.MinValue)
			Me._buildTo = MxDataUtility.TryGetValueFromDictionary(Of Double)(dictionary, "BuildTo", Double.MinValue)
			Me._autoOrder = MxDataUtility.TryGetValueFromDictionary(Of Boolean)(dictionary, "AutoOrder", Nothing)
			Me._salesItemID = MxDataUtility.TryGetValueFromDictionary(Of Int64)(dictionary, "SalesItemID", Int64.MinValue)
			Me._mxCode = MxDataUtility.TryGetValueFromDictionary(Of Integer)(dictionary, "MxCode", Int32.MinValue)
			' The one key read here that the reader constructor does not read. A dictionary built
			' from Items round-trips every property, including this one.
			Me._generateProductKey = MxDataUtility.TryGetValueFromDictionary(Of Boolean)(dictionary, "GenerateProductKey", Nothing)
			Me._isStyle = MxDataUtility.TryGetValueFromDictionary(Of Boolean)(dictionary, "IsStyle", Nothing)
			Me._isProduct = MxDataUtility.TryGetValueFromDictionary(Of Boolean)(dictionary, "IsProduct", Nothing)
		End Sub


		''' <summary>
		''' Holds the dictionary built by Items. Every setter resets it to Nothing, and the
		''' constructors leave it unset, so it is only ever filled on demand.
		''' </summary>
		Private _items As Dictionary(Of String, Object)
		''' <summary>
		''' Overrides the base entity's dictionary view. XmlIgnore keeps it out of XML output
		''' because it duplicates the serialised properties.
		''' </summary>
		<XmlIgnore()> _
		Public Overrides ReadOnly Property Items As Dictionary(Of String, Object)
			Get
				' The dictionary is built on the first read after construction or after any
				' accepted property change; later reads reuse it until a setter clears it.
				If Me._items Is Nothing Then

					Me._items = New Dictionary(Of String, Object)
					' Each value is boxed as it stands when the dictionary is built. For example,
					' setting Price to 9.5 clears the cache, and the next Items read returns
					' "Price" mapped to 9.5. Dictionary.Add throws on a duplicate key, so each of
					' the 33 names may appear only once.
					Me._items.Add("ProductKey", Me._productKey)
					Me._items.Add("EntityID", Me._entityID)
					Me._items.Add("Description", Me._description)
					Me._items.Add("DepartmentKey", Me._departmentKey)
					Me._items.Add("Script", Me._script)
					Me._items.Add("Target", Me._target)
					Me._items.Add("Tooltip", Me._tooltip)
					Me._items.Add("ProductName", Me._productName)
					Me._items.Add("ProductCode", Me._productCode)
					Me._items.Add("Abbreviation", Me._abbreviation)
					Me._items.Add("ProductGroupKey", Me._productGroupKey)
					Me._items.Add("Active", Me._active)
					Me._items.Add("Child", Me._child)
					Me._items.Add("Qty", Me._qty)
					Me._items.Add("Price", Me._price)
					Me._items.Add("Cost", Me._cost)
					Me._items.Add("TaxRate", Me._taxRate)
					Me._items.Add("Variable", Me._variable)
					Me._items.Add("Percentage", Me._percentage)
					Me._items.Add("DisplayOrder", Me._displayOrder)
					Me._items.Add("Barcode", Me._barcode)
					Me._items.Add("BaseUnits", Me._baseUnits)
					Me._items.Add("Amount", Me._amount)
					Me._items.Add("CountFactor", Me._countFactor)
					Me._items.Add("CountUnits", Me._countUnits)
					Me._items.Add("Yield", Me._yield)
					Me._items.Add("BuildTo", Me._buildTo)
					Me._items.Add("AutoOrder", Me._autoOrder)
					Me._items.Add("SalesItemID", Me._salesItemID)
					Me._items.Add("MxCode", Me._mxCode)
					Me._items.Add("GenerateProductKey", Me._generateProductKey)
					Me._items.Add("IsStyle", Me._isStyle)
					Me._items.Add("IsProduct", Me._isProduct)

				End If

				' Returns the cached instance itself. Editing the returned dictionary does not
				' change any field, and such edits are lost as soon as a setter clears the cache.
				Return Me._items
			End Get
		End Property

		''' <summary>
		''' Backing store for the lazily created shared Empty instance. It is Nothing until Empty is
		''' first read.
		''' </summary>
		<DebuggerBrowsable(DebuggerBrowsableState.Never)> _
		Private Shared _empty As Product
		''' <summary>
		''' Returns one shared instance whose fields hold the missing-value sentinels. Because it is
		''' a single mutable object, a property set on it is seen by every later caller of Empty.
		''' </summary>
		Public Shared ReadOnly Property Empty As Product
			Get
				If Product._empty Is Nothing Then

					' The fields are filled through the property setters rather than directly.
					' Each value that differs from the default raises OnPropertyChanged, and every
					' text field moves from Nothing to String.Empty.
					Product._empty = New Product()
					With Product._empty
						.ProductKey = Int32.MinValue
						.EntityID = Int64.MinValue
						.Description = String.Empty
						.DepartmentKey = Int32.MinValue
						.Script = String.Empty
						.Target = String.Empty
						.Tooltip = String.Empty
						.ProductName = String.Empty
						.ProductCode = String.Empty
						.Abbreviation = String.Empty
						.ProductGroupKey = Int32.MinValue
						' Nothing as a Boolean is False, which already equals the field's default,
						' so this and the other Boolean assignments raise no notification.
						.Active = Nothing
						.Child = Nothing
						.Qty = Int32.MinValue
						.Price = Decimal.MinValue
						.Cost = Decimal.MinValue
						.TaxRate = Double.MinValue
						.Variable = Nothing
						.Percentage = Nothing
						.DisplayOrder = Int32.MinValue
						.Barcode = String.Empty
						.BaseUnits = String.Empty
						.Amount = Double.MinValue
						.CountFactor = Double.MinValue
						.CountUnits = String.Empty
						.Yield = Double.MinValue
						.BuildTo = Double.MinValue
						.AutoOrder = Nothing
						.SalesItemID = Int64.MinValue
						.MxCode = Int32.MinValue
						.GenerateProductKey = Nothing
						.IsStyle = Nothing
						.IsProduct = Nothing
					End With
				End If

				' Every call after the first returns the same object without rebuilding it.
				Return Product._empty
			End Get
		End Property

		''' <summary>
		''' Builds a fresh collection of the 33 public properties by name, in declaration order.
		''' Type.GetProperty returns Nothing for a name that matches no public property, so a
		''' renamed property must be renamed here as well.
		''' </summary>
		Public Shared Function PropertyInformation() As PropertyInfoCollection
			Dim collection As PropertyInfoCollection = New PropertyInfoCollection()

			Dim entityType As Type = GetType(Product)
			collection.Add(entityType.GetProperty("ProductKey"))
			collection.Add(entityType.GetProperty("EntityID"))
			collection.Add(entityType.GetProperty("Description"))
			collection.Add(entityType.GetProperty("DepartmentKey"))
			collection.Add(entityType.GetProperty("Script"))
			collection.Add(entityType.GetProperty("Target"))
			collection.Add(entityType.GetProperty("Tooltip"))
			collection.Add(entityType.GetProperty("ProductName"))
			collection.Add(entityType.GetProperty("ProductCode"))
			collection.Add(entityType.GetProperty("Abbreviation"))
			collection.Add(entityType.GetProperty("ProductGroupKey"))
			collection.Add(entityType.GetProperty("Active"))
			collection.Add(entityType.GetProperty("Child"))
			collection.Add(entityType.GetProperty("Qty"))
			collection.Add(entityType.GetProperty("Price"))
			collection.Add(entityType.GetProperty("Cost"))
			collection.Add(entityType.GetProperty("TaxRate"))
			collection.Add(entityType.GetProperty("Variable"))
			collection.Add(entityType.GetProperty("Percentage"))
			collection.Add(entityType.GetProperty("DisplayOrder"))
			collection.Add(entityType.GetProperty("Barcode"))
			collection.Add(entityType.GetProperty("BaseUnits"))
			collection.Add(entityType.GetProperty("Amount"))
			collection.Add(entityType.GetProperty("CountFactor"))
			collection.Add(entityType.GetProperty("CountUnits"))
			collection.Add(entityType.GetProperty("Yield"))
			collection.Add(entityType.GetProperty("BuildTo"))
			collection.Add(entityType.GetProperty("AutoOrder"))
			collection.Add(entityType.GetProperty("SalesItemID"))
			collection.Add(entityType.GetProperty("MxCode"))
			collection.Add(entityType.GetProperty("GenerateProductKey"))
			collection.Add(entityType.GetProperty("IsStyle"))
			collection.Add(entityType.GetProperty("IsProduct"))

			Return collection
		End Function

		''' <summary>
		''' Same list as PropertyInformation minus GenerateProductKey, giving 32 entries. It matches
		''' exactly the columns the reader constructor reads.
		''' </summary>
		Public Shared Function ReaderPropertyInformation() As PropertyInfoCollection
			Dim collection As PropertyInfoCollection = New PropertyInfoCollection()

			Dim entityType As Type = GetType(Product)
			collection.Add(entityType.GetProperty("ProductKey"))
			collection.Add(entityType.GetProperty("EntityID"))
			collection.Add(entityType.GetProperty("Description"))
			collection.Add(entityType.GetProperty("DepartmentKey"))
			collection.Add(entityType.GetProperty("Script"))
			collection.Add(entityType.GetProperty("Target"))
			collection.Add(entityType.GetProperty("Tooltip"))
			collection.Add(entityType.GetProperty("ProductName"))
			collection.Add(entityType.GetProperty("ProductCode"))
			collection.Add(entityType.GetProperty("Abbreviation"))
			collection.Add(entityType.GetProperty("ProductGroupKey"))
			collection.Add(entityType.GetProperty("Active"))
			collection.Add(entityType.GetProperty("Child"))
			collection.Add(entityType.GetProperty("Qty"))
			collection.Add(entityType.GetProperty("Price"))
			collection.Add(entityType.GetProperty("Cost"))
			collection.Add(entityType.GetProperty("TaxRate"))
			collection.Add(entityType.GetProperty("Variable"))
			collection.Add(entityType.GetProperty("Percentage"))
			collection.Add(entityType.GetProperty("DisplayOrder"))
			collection.Add(entityType.GetProperty("Barcode"))
			collection.Add(entityType.GetProperty("BaseUnits"))
			collection.Add(entityType.GetProperty("Amount"))
			collection.Add(entityType.GetProperty("CountFactor"))
			collection.Add(entityType.GetProperty("CountUnits"))
			collection.Add(entityType.GetProperty("Yield"))
			collection.Add(entityType.GetProperty("BuildTo"))
			collection.Add(entityType.GetProperty("AutoOrder"))
			collection.Add(entityType.GetProperty("SalesItemID"))
			collection.Add(entityType.GetProperty("MxCode"))
			collection.Add(entityType.GetProperty("IsStyle"))
			collection.Add(entityType.GetProperty("IsProduct"))

			' A new collection is built on each call, so a caller may change it without affecting
			' other callers.
			Return collection
		End Function

    End Class
End Namespace
