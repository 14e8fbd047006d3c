' Holds one register float record as a display name, a number and an in-use flag, with the same
' layout as BankingDepositInfo. Setters clear the cached Items dictionary, and constructors fill
' the fields from arguments, a reader row or a dictionary. PropertyInformation lists the three
' properties by reflection. RegisterFloatList turns every reader row into an instance and can pass
' the list to a reader along with that metadata.
Imports System.Data
Imports Brinofen.BusinessObjects.Common
Imports System.Collections.Generic

Namespace CashManagement
<Serializable()> _
Public Class RegisterFloat
    Inherits MxBusinessObject

#Region " Fields "
    <DebuggerBrowsable(DebuggerBrowsableState.Never)> _
    Private _displayName As String
    <DebuggerBrowsable(DebuggerBrowsableState.Never)> _
    Private _floatNumber As Int32
    <DebuggerBrowsable(DebuggerBrowsableState.Never)> _
    Private _inUse As Boolean
#End Region

#Region " Properties "

    Public Property DisplayName As String
        Get
            Return _displayName
        End Get
        Set(value As String)
            _displayName = value
            ' Resetting the cache makes Items pick up the new value on its next read; each setter
            ' does this.
            _items = Nothing
        End Set
    End Property

    Public Property FloatNumber As Int32
        Get
            Return _floatNumber
        End Get
        Set(value As Int32)
            _floatNumber = value
            _items = Nothing
        End Set
    End Property

    Public Property InUse As Boolean
        Get
            Return _inUse
        End Get
        Set(value As Boolean)
            _inUse = value
            _items = Nothing
        End Set
    End Property

#End Region

#Region " Constructors "

    Public Sub New()
    End Sub

    Public Sub New(ByVal displayName As String, ByVal floatNumber As Int32, ByVal inUse As Boolean)
        _displayName = displayName
        _floatNumber = floatNumber
        _inUse = inUse
    End Sub

#Region " Reader Constructor "
    ''' <summary>
    ''' Reads the row the reader is already positioned on, passing Nothing, Int32.MinValue and False
    ''' as the fallbacks. Because the Boolean fallback is False, a float read without an InUse value
    ''' can't be told apart from one marked not in use.
    ''' </summary>
    Public Sub New(ByVal reader As IDataReader, Optional ByVal closeAfterRead As Boolean = True)
        _displayName = RENVATEC.Utilities.MxDataUtility.TryGetValueFromReader(Of String)(reader, "DisplayName", Nothing)
        _floatNumber = RENVATEC.Utilities.MxDataUtility.TryGetValueFromReader(Of Int32)(reader, "FloatNumber", Int32.MinValue)
        _inUse = RENVATEC.Utilities.MxDataUtility.TryGetValueFromReader(Of Boolean)(reader, "InUse", False)
        ' RegisterFloatList passes False here so its loop can move on to the next row.
        If closeAfterRead Then
            reader.Close()
        End If
    End Sub
#End Region

#Region " Dictionary Constructor "
    ''' <summary>
    ''' Unlike the reader path, the DisplayName fallback here is String.Empty rather than Nothing.
    ''' </summary>
    Public Sub New(ByVal dictionary As System.Collections.IDictionary)
        _displayName = RENVATEC.Utilities.MxDataUtility.TryGetValueFromDictionary(Of String)(dictionary, "DisplayName", String.Empty)
        _floatNumber = RENVATEC.Utilities.MxDataUtility.TryGetValueFromDictionary(Of Int32)(dictionary, "FloatNumber", Int32.MinValue)
        _inUse = RENVATEC.Utilities.MxDataUtility.TryGetValueFromDictionary(Of Boolean)(dictionary, "InUse", False)
    End Sub
#End Region

#End Region

#Region " Private Variables "
    Private _items As Dictionary(Of String, Object)
#End Region

#Region " IMxBusinessObjectMapping Members "

    ''' <summary>
    ''' Built once and reused until a setter clears it; values are captured at build time, with
    ''' FloatNumber and InUse boxed.
    ''' </summary>
    <Xml.Serialization.XmlIgnore()> _
    Public Overrides ReadOnly Property Items As Dictionary(Of String, Object)
        Get
            If _items Is Nothing Then
                _items = New Dictionary(Of String, Object)
                _items.Add("DisplayName", _displayName)
                _items.Add("FloatNumber", _floatNumber)
                _items.Add("InUse", _inUse)
            End If
            Return _items
        End Get
    End Property

#End Region

#Region " Shared Properties "

    ''' <summary>
    ''' Returns one lazily created instance shared by all callers. Its values match the dictionary
    ''' constructor's fallbacks, yet any object built that way is a different instance, so a
    ''' reference comparison with Empty will not match it.
    ''' </summary>
    Public Shared ReadOnly Property [Empty] As RegisterFloat
        Get
            If _empty Is Nothing Then
                _empty = New RegisterFloat
                With _empty
                    .DisplayName = String.Empty
                    .FloatNumber = Int32.MinValue
                    .InUse = False
                End With
            End If
            Return _empty
        End Get
    End Property
    <DebuggerBrowsable(DebuggerBrowsableState.Never)> _
    Private Shared _empty As RegisterFloat

#End Region

#Region " Property Information "

    ''' <summary>
    ''' Names must match the property names exactly; a misspelled name makes GetProperty add Nothing
    ''' to the collection.
    ''' </summary>
    Public Shared Function PropertyInformation() As RENVATEC.Utilities.PropertyInfoCollection
        Dim propertyInfo As New RENVATEC.Utilities.PropertyInfoCollection
        With GetType(RegisterFloat)
            propertyInfo.Add(.GetProperty("DisplayName"))
            propertyInfo.Add(.GetProperty("FloatNumber"))
            propertyInfo.Add(.GetProperty("InUse"))
        End With
        Return propertyInfo
    End Function

#End Region

End Class

'''<Summary>
''' List(Of ) Class
''' Used Whenever a call to the database will be returning a complete list of objects
''' Inherits from List(Of T) where T is the same type as the containing class, in this case RegisterFloat
''' </Summary>
<Serializable()> _
Public Class RegisterFloatList
    Inherits List(Of RegisterFloat)

#Region " Constructors "
    Public Sub New()
    End Sub

    ''' <summary>
    ''' Each Read moves to the next row before an item is built from it; with no rows, the list
    ''' stays empty and the reader is still closed.
    ''' </summary>
    Public Sub New(ByVal reader As IDataReader)
        Do While reader.Read
            Me.Add(New RegisterFloat(reader, False))
        Loop
        If Not reader.IsClosed Then reader.Close()
    End Sub

    Public Function ToBusinessObjectList() As List(Of MxBusinessObject)
        Return New List(Of MxBusinessObject)(Me.ToArray)
    End Function

    Public Function CreateReader() As RENVATEC.Utilities.MxBusinessObjectDataReader(Of RegisterFloat)
        Return New RENVATEC.Utilities.MxBusinessObjectDataReader(Of RegisterFloat)(Me, RegisterFloat.PropertyInformation())
    End Function

#End Region

End Class
End Namespace
