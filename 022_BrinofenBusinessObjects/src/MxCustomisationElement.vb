' Holds one customisation row as nine typed values: two 64-bit integers, two strings, two doubles,
' two dates and an ID. It moves that row between a data reader or dictionary, change notification
' and a keyed snapshot. The constructors write the fields directly. For values not found they use
' Int64.MinValue, Double.MinValue and MxConstants.DATETIME_NULL, the same sentinels the shared
' Empty instance carries. Each setter acts only on a real change: it drops the cached Items
' dictionary and raises OnPropertyChanged, and Items rebuilds from the fields on its next read.
' PropertyInformation exposes the nine properties by reflection in a fixed order for reader-style
' consumers.
Imports System.ComponentModel
Imports System.Xml.Serialization
Imports System.Reflection
Imports Brinofen.Common.Data
Imports Brinofen.Common.Domain
Imports RENVATEC.Utilities


''' <summary>
''' Marked Serializable so the whole entity can be serialized; Items is kept out of XML
''' serialization by its own attribute.
''' </summary>
<System.Serializable()>
Public Class MxCustomisationElement
    Inherits EntityBase

#Region " Class Member Declarations "
    ''' <summary>
    ''' The constructors assign these fields directly rather than through the setters, so no change
    ''' notification fires while an element is being built.
    ''' </summary>
    Private _functionBigInt1 As Int64
    Private _functionBigInt2 As Int64
    Private _functionVarChar1 As String
    Private _functionVarChar2 As String
    Private _functionFloat1 As Double
    Private _functionFloat2 As Double
    Private _functionDate1 As DateTime
    Private _functionDate2 As DateTime
    ''' <summary>
    ''' FunctionID is read, exposed and placed in Items like the other values, but Equals does not
    ''' compare it.
    ''' </summary>
    Private _functionID As Int64
    ''' <summary>
    ''' Cache for the keyed snapshot returned by Items; Nothing means it must be rebuilt, and every
    ''' setter that stores a new value resets it.
    ''' </summary>
    Private _items As System.Collections.Generic.Dictionary(Of String, Object)

#End Region ' Class Member Declarations

#Region " Constructors "

    ''' <summary>
    ''' Leaves every field at its .NET default (0, Nothing, DateTime.MinValue) rather than at the
    ''' sentinels Empty uses.
    ''' </summary>
    Public Sub New()
        MyBase.New()
    End Sub

    ''' <summary>
    ''' Stores all nine values exactly as given; pass the sentinels explicitly to mark a value as
    ''' absent.
    ''' </summary>
    Public Sub New(ByVal functionBigInt1 As Int64, _
             ByVal functionBigInt2 As Int64, _
             ByVal functionVarChar1 As String, _
             ByVal functionVarChar2 As String, _
             ByVal functionFloat1 As Double, _
             ByVal functionFloat2 As Double, _
             ByVal functionDate1 As DateTime, _
             ByVal functionDate2 As DateTime, _
             ByVal functionID As Int64)
        MyBase.New()
        _functionBigInt1 = functionBigInt1
        _functionBigInt2 = functionBigInt2
        _functionVarChar1 = functionVarChar1
        _functionVarChar2 = functionVarChar2
        _functionFloat1 = functionFloat1
        _functionFloat2 = functionFloat2
        _functionDate1 = functionDate1
        _functionDate2 = functionDate2
        _functionID = functionID
    End Sub

    ''' <summary>
    ''' Closes the reader after reading; use the two-argument overload when the reader must stay
    ''' open for further rows.
    ''' </summary>
    Public Sub New(ByVal reader As IDataReader)
        Me.New(reader, True)
    End Sub

    ''' <summary>
    ''' Reads whichever row the reader is already on and never calls Read itself, so the caller must
    ''' position it first; a caller looping over rows passes False, as MxDayList does for MxDay.
    ''' </summary>
    Public Sub New(ByVal reader As IDataReader, ByVal closeAfterRead As Boolean)
        MyBase.New()
        ' Column names must match the result set's columns; the third argument is the fallback
        ' handed to DataHelper, Nothing for the two text columns.
        _functionBigInt1 = DataHelper.TryGetValueFromReader(reader, "FunctionBigInt1", Int64.MinValue)
        _functionBigInt2 = DataHelper.TryGetValueFromReader(reader, "FunctionBigInt2", Int64.MinValue)
        _functionVarChar1 = DataHelper.TryGetValueFromReader(reader, "FunctionVarChar1", CType(Nothing, String))
        _functionVarChar2 = DataHelper.TryGetValueFromReader(reader, "FunctionVarChar2", CType(Nothing, String))
        _functionFloat1 = DataHelper.TryGetValueFromReader(reader, "FunctionFloat1", Double.MinValue)
        _functionFloat2 = DataHelper.TryGetValueFromReader(reader, "FunctionFloat2", Double.MinValue)
        _functionDate1 = DataHelper.TryGetValueFromReader(reader, "FunctionDate1", MxConstants.DATETIME_NULL)
        _functionDate2 = DataHelper.TryGetValueFromReader(reader, "FunctionDate2", MxConstants.DATETIME_NULL)
        _functionID = DataHelper.TryGetValueFromReader(reader, "FunctionID", Int64.MinValue)

        ' Only the current row has been consumed, so closing here discards any rows still unread.
        If closeAfterRead Then
            reader.Close()
        End If
    End Sub

    ''' <summary>
    ''' Uses the same key names as the reader columns, but the text fallbacks are String.Empty
    ''' instead of the Nothing the reader constructor uses.
    ''' </summary>
    Public Sub New(ByVal dictionary As System.Collections.IDictionary)
        MyBase.New()
        _functionBigInt1 = DataHelper.TryGetValueFromDictionary(dictionary, "FunctionBigInt1", Int64.MinValue)
        _functionBigInt2 = DataHelper.TryGetValueFromDictionary(dictionary, "FunctionBigInt2", Int64.MinValue)
        _functionVarChar1 = DataHelper.TryGetValueFromDictionary(dictionary, "FunctionVarChar1", String.Empty)
        _functionVarChar2 = DataHelper.TryGetValueFromDictionary(dictionary, "FunctionVarChar2", String.Empty)
        _functionFloat1 = DataHelper.TryGetValueFromDictionary(dictionary, "FunctionFloat1", Double.MinValue)
        _functionFloat2 = DataHelper.TryGetValueFromDictionary(dictionary, "FunctionFloat2", Double.MinValue)
        _functionDate1 = DataHelper.TryGetValueFromDictionary(dictionary, "FunctionDate1", MxConstants.DATETIME_NULL)
        _functionDate2 = DataHelper.TryGetValueFromDictionary(dictionary, "FunctionDate2", MxConstants.DATETIME_NULL)
        _functionID = DataHelper.TryGetValueFromDictionary(dictionary, "FunctionID", Int64.MinValue)
    End Sub


#End Region ' MxCustomisationElement Constructors

#Region " Public Properties "

    ''' <summary>
    ''' Compares eight of the nine values, leaving out FunctionID, so two elements that differ only
    ''' by ID are equal. The strings use VB's = operator, which treats Nothing and String.Empty as
    ''' equal. The doubles use IEEE comparison, so an element holding NaN is not equal to itself.
    ''' </summary>
    Public Overrides Function Equals(obj As Object) As Boolean
        ' TypeOf also accepts subclasses of this type, so a derived instance can compare equal
        ' here.
        If obj Is Nothing OrElse Not TypeOf obj Is MxCustomisationElement Then
            Return False
        Else
            Dim mxNewCustomisationElement As MxCustomisationElement = CType(obj, MxCustomisationElement)
            Return _functionBigInt1 = mxNewCustomisationElement.FunctionBigInt1 AndAlso _
                _functionBigInt2 = mxNewCustomisationElement.FunctionBigInt2 AndAlso _
                _functionDate1 = mxNewCustomisationElement.FunctionDate1 AndAlso _
                _functionDate2 = mxNewCustomisationElement.FunctionDate2 AndAlso _
                _functionFloat1 = mxNewCustomisationElement.FunctionFloat1 AndAlso _
                _functionFloat2 = mxNewCustomisationElement.FunctionFloat2 AndAlso _
                _functionVarChar1 = mxNewCustomisationElement.FunctionVarChar1 AndAlso _
                _functionVarChar2 = mxNewCustomisationElement.FunctionVarChar2
        End If
    End Function
    Public Overridable Property FunctionBigInt1() As Int64
        Get
            Return _functionBigInt1
        End Get
        Set(ByVal value As Int64)
            ' A boxed Int64 is never Nothing, so only the middle Not Equals test can be true. For
            ' example, setting 5 over 5 does nothing, while setting 5 over 0 stores it, clears the
            ' cache and notifies.
            If (CObj(_functionBigInt1) Is Nothing AndAlso Not CObj(value) Is Nothing) OrElse _
                (Not CObj(value) Is Nothing AndAlso Not _functionBigInt1.Equals(value)) OrElse _
                (CObj(value) Is Nothing AndAlso Not CObj(_functionBigInt1) Is Nothing) Then
                _functionBigInt1 = value
                _items = Nothing ' invalidate the Items collection
                ' Raised after the cache is cleared, so a handler that reads Items gets a snapshot
                ' rebuilt with the new value.
                OnPropertyChanged("FunctionBigInt1")
            End If
        End Set
    End Property
    Public Overridable Property FunctionBigInt2() As Int64
        Get
            Return _functionBigInt2
        End Get
        Set(ByVal value As Int64)
            If (CObj(_functionBigInt2) Is Nothing AndAlso Not CObj(value) Is Nothing) OrElse _
                (Not CObj(value) Is Nothing AndAlso Not _functionBigInt2.Equals(value)) OrElse _
                (CObj(value) Is Nothing AndAlso Not CObj(_functionBigInt2) Is Nothing) Then
                _functionBigInt2 = value
                _items = Nothing ' invalidate the Items collection
                OnPropertyChanged("FunctionBigInt2")
            End If
        End Set
    End Property
    Public Overridable Property FunctionVarChar1() As String
        Get
            Return _functionVarChar1
        End Get
        Set(ByVal value As String)
            ' Strings can be Nothing, so all three tests matter: Nothing to text, text to other
            ' text, and text to Nothing each count as a change. String.Equals is ordinal and
            ' case-sensitive, so "a" over "A" is a change, and here Nothing and String.Empty
            ' differ, unlike in Equals.
            If (_functionVarChar1 Is Nothing AndAlso Not value Is Nothing) OrElse _
                (Not value Is Nothing AndAlso Not _functionVarChar1.Equals(value)) OrElse _
                (value Is Nothing AndAlso Not _functionVarChar1 Is Nothing) Then
                _functionVarChar1 = value
                _items = Nothing ' invalidate the Items collection
                OnPropertyChanged("FunctionVarChar1")
            End If
        End Set
    End Property
    Public Overridable Property FunctionVarChar2() As String
        Get
            Return _functionVarChar2
        End Get
        Set(ByVal value As String)
            If (_functionVarChar2 Is Nothing AndAlso Not value Is Nothing) OrElse _
                (Not value Is Nothing AndAlso Not _functionVarChar2.Equals(value)) OrElse _
                (value Is Nothing AndAlso Not _functionVarChar2 Is Nothing) Then
                _functionVarChar2 = value
                _items = Nothing ' invalidate the Items collection
                OnPropertyChanged("FunctionVarChar2")
            End If
        End Set
    End Property
    Public Overridable Property FunctionFloat1() As Double
        Get
            Return _functionFloat1
        End Get
        Set(ByVal value As Double)
            ' Double.Equals treats NaN as equal to NaN, so assigning NaN over NaN raises no
            ' notification.
            If (CObj(_functionFloat1) Is Nothing AndAlso Not CObj(value) Is Nothing) OrElse _
                (Not CObj(value) Is Nothing AndAlso Not _functionFloat1.Equals(value)) OrElse _
                (CObj(value) Is Nothing AndAlso Not CObj(_functionFloat1) Is Nothing) Then
                _functionFloat1 = value
                _items = Nothing ' invalidate the Items collection
                OnPropertyChanged("FunctionFloat1")
            End If
        End Set
    End Property
    Public Overridable Property FunctionFloat2() As Double
        Get
            Return _functionFloat2
        End Get
        Set(ByVal value As Double)
            If (CObj(_functionFloat2) Is Nothing AndAlso Not CObj(value) Is Nothing) OrElse _
                (Not CObj(value) Is Nothing AndAlso Not _functionFloat2.Equals(value)) OrElse _
                (CObj(value) Is Nothing AndAlso Not CObj(_functionFloat2) Is Nothing) Then
                _functionFloat2 = value
                _items = Nothing ' invalidate the Items collection
                OnPropertyChanged("FunctionFloat2")
            End If
        End Set
    End Property
    Public Overridable Property FunctionDate1() As System.DateTime
        Get
            Return _functionDate1
        End Get
        Set(ByVal value As System.DateTime)
            ' DateTime.Equals compares ticks only, so a value that differs only in Kind is not
            ' treated as a change.
            If (CObj(_functionDate1) Is Nothing AndAlso Not CObj(value) Is Nothing) OrElse _
                (Not CObj(value) Is Nothing AndAlso Not _functionDate1.Equals(value)) OrElse _
                (CObj(value) Is Nothing AndAlso Not CObj(_functionDate1) Is Nothing) Then
                _functionDate1 = value
                _items = Nothing ' invalidate the Items collection
                OnPropertyChanged("FunctionDate1")
            End If
        End Set
    End Property
    Public Overridable Property FunctionDate2() As System.DateTime
        Get
            Return _functionDate2
        End Get
        Set(ByVal value As System.DateTime)
            If (CObj(_functionDate2) Is Nothing AndAlso Not CObj(value) Is Nothing) OrElse _
                (Not CObj(value) Is Nothing AndAlso Not _functionDate2.Equals(value)) OrElse _
                (CObj(value) Is Nothing AndAlso Not CObj(_functionDate2) Is Nothing) Then
                _functionDate2 = value
                _items = Nothing ' invalidate the Items collection
                OnPropertyChanged("FunctionDate2")
            End If
        End Set
    End Property
    Public Overridable Property FunctionID() As Int64
        Get
            Return _functionID
        End Get
        Set(ByVal value As Int64)
            ' Changing the ID clears Items and notifies like the other properties, even though it
            ' plays no part in Equals.
            If (CObj(_functionID) Is Nothing AndAlso Not CObj(value) Is Nothing) OrElse _
                (Not CObj(value) Is Nothing AndAlso Not _functionID.Equals(value)) OrElse _
                (CObj(value) Is Nothing AndAlso Not CObj(_functionID) Is Nothing) Then
                _functionID = value
                _items = Nothing ' invalidate the Items collection
                OnPropertyChanged("FunctionID")
            End If
        End Set
    End Property


#End Region ' MxCustomisationElement Public Properties

#Region " Overrides"

    ''' <summary>
    ''' Built on first read from the current fields and kept until a setter clears it. The values
    ''' are boxed copies taken at build time, and the keys match the reader and dictionary names.
    ''' Callers receive the cached dictionary itself, so edits to it last until the next property
    ''' change.
    ''' </summary>
    <XmlIgnore()> _
    Public Overrides ReadOnly Property Items() As System.Collections.Generic.Dictionary(Of String, Object)
        Get
            If _items Is Nothing Then
                _items = New System.Collections.Generic.Dictionary(Of String, Object)
                ' Dictionary.Add throws on a repeated key, so each name must appear exactly once
                ' in this list.
                _items.Add("FunctionBigInt1", _functionBigInt1)
                _items.Add("FunctionBigInt2", _functionBigInt2)
                _items.Add("FunctionVarChar1", _functionVarChar1)
                _items.Add("FunctionVarChar2", _functionVarChar2)
                _items.Add("FunctionFloat1", _functionFloat1)
                _items.Add("FunctionFloat2", _functionFloat2)
                _items.Add("FunctionDate1", _functionDate1)
                _items.Add("FunctionDate2", _functionDate2)
                _items.Add("FunctionID", _functionID)
            End If
            Return _items
        End Get
    End Property

#End Region ' Overrides

#Region " Brinofen Data Transfer Object - Empty"
    ''' <summary>
    ''' Created on first use and then shared by every caller of Empty.
    ''' </summary>
    Private Shared _empty As MxCustomisationElement
    Public Shared ReadOnly Property [Empty]() As MxCustomisationElement
        Get
            ' The same instance is returned on every call, so changing its properties changes what
            ' later callers of Empty see. It is filled through the setters, so values that differ
            ' from the constructor defaults raise OnPropertyChanged on it.
            If _empty Is Nothing Then
                _empty = New MxCustomisationElement
                With _empty
                    .FunctionBigInt1 = Int64.MinValue
                    .FunctionBigInt2 = Int64.MinValue
                    .FunctionVarChar1 = String.Empty
                    .FunctionVarChar2 = String.Empty
                    .FunctionFloat1 = Double.MinValue
                    .FunctionFloat2 = Double.MinValue
                    .FunctionDate1 = MxConstants.DATETIME_NULL
                    .FunctionDate2 = MxConstants.DATETIME_NULL
                    .FunctionID = Int64.MinValue
                End With
            End If
            Return _empty
        End Get
    End Property
#End Region ' Brinofen Data Transfer Object - Empty

#Region " Brinofen Data Transfer Object - Helper Methods"

    ''' <summary>
    ''' Looks up each property by name through reflection into a new collection on every call.
    ''' Type.GetProperty returns Nothing for an unknown name, so renaming a property without
    ''' updating its string here would add Nothing.
    ''' </summary>
    Public Shared Function PropertyInformation() As RENVATEC.Utilities.PropertyInfoCollection
        Dim props As New RENVATEC.Utilities.PropertyInfoCollection
        Dim t As System.Type = GetType(MxCustomisationElement)

        props.Add(t.GetProperty("FunctionBigInt1"))
        props.Add(t.GetProperty("FunctionBigInt2"))
        props.Add(t.GetProperty("FunctionVarChar1"))
        props.Add(t.GetProperty("FunctionVarChar2"))
        props.Add(t.GetProperty("FunctionFloat1"))
        props.Add(t.GetProperty("FunctionFloat2"))
        props.Add(t.GetProperty("FunctionDate1"))
        props.Add(t.GetProperty("FunctionDate2"))
        props.Add(t.GetProperty("FunctionID"))

        Return props
    End Function

    ''' <summary>
    ''' Returns exactly the PropertyInformation set. MxDayList.CreateReader shows the matching
    ''' pattern for MxDay, passing the list and its reader property set to
    ''' MxBusinessObjectDataReader.
    ''' </summary>
    Public Shared Function ReaderPropertyInformation() As RENVATEC.Utilities.PropertyInfoCollection
        Return PropertyInformation()
    End Function

#End Region ' Brinofen Data Transfer Object - Helper Methods

End Class
