' Represents a control-info system code as a business object with an ID and a code string. It can
' be built from the current data-reader row, from a dictionary, or from explicit values. Both
' setters clear the cached Items map, and a shared Empty instance holds Long.MinValue and
' String.Empty.
Imports Brinofen.Common.Domain
Imports RENVATEC.Utilities
Imports System.Collections.Generic
Imports System.Xml.Serialization

<Serializable()> _
Public Class ControlInfoSystemCode
    Inherits MxBusinessObject
#Region "Member Variables"
    Private _controlInfoSystemCodeID As Long
    Private _controlInfoSystemCode As String
#End Region
#Region "Constructors"
    Public Sub New()
    End Sub

    Public Sub New( _
     ByVal controlInfoSystemCodeID As Long, _
     ByVal controlInfoSystemCode As String)
        _controlInfoSystemCodeID = controlInfoSystemCodeID
        _controlInfoSystemCode = controlInfoSystemCode
    End Sub

    ''' <summary>
    ''' Reads only the current row, so the caller must already have called Read. The reader is
    ''' closed by default, which is why ControlInfoSystemCodeList passes False.
    ''' </summary>
    Public Sub New(ByVal reader As IDataReader, ByVal Optional closeAfterRead As Boolean = True)
        _controlInfoSystemCodeID = MxDataUtility.TryGetValueFromReader(reader, "ControlInfoSystemCodeID", Long.MinValue)
        ' A missing code becomes Nothing here, but String.Empty from the dictionary constructor
        ' and in Empty.
        _controlInfoSystemCode = MxDataUtility.TryGetValueFromReader(reader, "ControlInfoSystemCode", CType(Nothing, String))
        If closeAfterRead = True Then
            reader.Close()
        End If
    End Sub

    Public Sub New(ByVal dictionary As IDictionary)
        ' Missing entries fall back to Long.MinValue and String.Empty, and the dictionary is only
        ' read, never changed.
        _controlInfoSystemCodeID = MxDataUtility.TryGetValueFromDictionary(dictionary, "ControlInfoSystemCodeID", Long.MinValue)
        _controlInfoSystemCode = MxDataUtility.TryGetValueFromDictionary(dictionary, "ControlInfoSystemCode", [String].Empty)
    End Sub
#End Region
#Region "Public Properties"
    Public Property ControlInfoSystemCodeID() As Long
        Get
            Return _controlInfoSystemCodeID
        End Get
        Set(ByVal value As Long)
            _controlInfoSystemCodeID = value
            ' Resetting the cache makes the next Items read show the new value.
            _items = Nothing
        End Set
    End Property

    Public Property ControlInfoSystemCode() As String
        Get
            Return _controlInfoSystemCode
        End Get
        Set(ByVal value As String)
            _controlInfoSystemCode = value
            _items = Nothing
        End Set
    End Property
#End Region

#Region "Item indexing"
    Private _items As Dictionary(Of String, Object)
    <XmlIgnore()> _
    Public Overrides ReadOnly Property Items() As Dictionary(Of String, Object)
        Get
            ' Built once and then reused until a setter sets _items back to Nothing.
            If (_items Is Nothing) Then
                _items = New Dictionary(Of String, Object)
                _items.Add("ControlInfoSystemCodeID", _controlInfoSystemCodeID)
                _items.Add("ControlInfoSystemCode", _controlInfoSystemCode)
            End If
            Return _items
        End Get
    End Property
#End Region

#Region "Empty"
    Private Shared _empty As ControlInfoSystemCode
    Public Shared ReadOnly Property Empty() As ControlInfoSystemCode
        Get
            ' Created on first access and shared, so any change made through its public setters is
            ' seen by every later caller.
            If _empty Is Nothing Then
                _empty = New ControlInfoSystemCode
                With _empty
                    .ControlInfoSystemCodeID = Long.MinValue
                    .ControlInfoSystemCode = [String].Empty
                End With
            End If
            Return _empty
        End Get
    End Property
#End Region
End Class
