' Carries one adjustment record made of a date, a title, a note and a full name. It can be built
' from parameters, a DataRow, a data reader or a dictionary, and a list type fills itself from a
' reader or a DataTable. The properties feed a lazily built Items dictionary that every setter
' invalidates. Shared Empty and FieldInfo members describe a blank instance and the field layout.
' A missing date defaults to MxConstants.DATETIME_NULL in all three source-based constructors.
Imports RENVATEC.Utilities

<Serializable()> _
Public Class AuditLogAdjustment
    Inherits MxBusinessObject

#Region " Private Member Declarations "
    Private _adjustDate As DateTime
    Private _title As String
    Private _auditNote As String
    Private _fullName As String
    Private _items As System.Collections.Generic.Dictionary(Of String, Object)
#End Region

#Region " Properties "
    Public Property AdjustDate() As DateTime
        Get
            Return _adjustDate
        End Get
        Set(ByVal Value As DateTime)
            _adjustDate = Value
            _items = Nothing
        End Set
    End Property

    Public Property Title() As String
        Get
            Return _title
        End Get
        Set(ByVal Value As String)
            _title = Value
            _items = Nothing
        End Set
    End Property

    Public Property AuditNote() As String
        Get
            Return _auditNote
        End Get
        Set(ByVal Value As String)
            _auditNote = Value
            _items = Nothing
        End Set
    End Property

    Public Property FullName() As String
        Get
            Return _fullName
        End Get
        Set(ByVal Value As String)
            _fullName = Value
            _items = Nothing
        End Set
    End Property
#End Region

#Region " Constructors "
    ''' <summary>
    ''' Leaves AdjustDate at the DateTime default and the strings at Nothing, whereas Empty uses
    ''' MxConstants.DATETIME_NULL and String.Empty.
    ''' </summary>
    Public Sub New()
    End Sub

    Public Sub New(ByVal adjustDate As DateTime, ByVal title As String, ByVal auditNote As String, ByVal fullName As String)
        _adjustDate = adjustDate
        _title = title
        _auditNote = auditNote
        _fullName = fullName
    End Sub

    ''' <summary>
    ''' Reads by column name from a single row, so unlike the reader constructor there is nothing to
    ''' close. String defaults here are Nothing.
    ''' </summary>
    Public Sub New(ByVal row As DataRow)
        _adjustDate = MxDataUtility.TryGetValueFromRow(Of DateTime)(row, "AdjustDate", MxConstants.DATETIME_NULL)
        _title = MxDataUtility.TryGetValueFromRow(Of String)(row, "Title", Nothing)
        _auditNote = MxDataUtility.TryGetValueFromRow(Of String)(row, "AuditNote", Nothing)
        _fullName = MxDataUtility.TryGetValueFromRow(Of String)(row, "FullName", Nothing)
    End Sub

    ''' <summary>
    ''' Expects the reader already positioned on a row. Closing defaults to True, so callers looping
    ''' over rows must pass False, as AuditLogAdjustmentList does.
    ''' </summary>
    Public Sub New(ByVal reader As IDataReader, Optional ByVal closeAfterRead As Boolean = True)
        _adjustDate = MxDataUtility.TryGetValueFromReader(Of DateTime)(reader, "AdjustDate", MxConstants.DATETIME_NULL)
        _title = MxDataUtility.TryGetValueFromReader(Of String)(reader, "Title", Nothing)
        _auditNote = MxDataUtility.TryGetValueFromReader(Of String)(reader, "AuditNote", Nothing)
        _fullName = MxDataUtility.TryGetValueFromReader(Of String)(reader, "FullName", Nothing)
        If closeAfterRead Then
            reader.Close()
        End If
    End Sub

    ''' <summary>
    ''' Missing strings become String.Empty here rather than Nothing as in the row and reader
    ''' constructors.
    ''' </summary>
    Public Sub New(ByVal dictionary As IDictionary)
        _adjustDate = MxDataUtility.TryGetValueFromDictionary(Of DateTime)(dictionary, "AdjustDate", MxConstants.DATETIME_NULL)
        _title = MxDataUtility.TryGetValueFromDictionary(Of String)(dictionary, "Title", String.Empty)
        _auditNote = MxDataUtility.TryGetValueFromDictionary(Of String)(dictionary, "AuditNote", String.Empty)
        _fullName = MxDataUtility.TryGetValueFromDictionary(Of String)(dictionary, "FullName", String.Empty)
    End Sub

#End Region

#Region " Business Object Member Overrides "
    <Xml.Serialization.XmlIgnore()> _
    Public Overrides ReadOnly Property Items() As System.Collections.Generic.Dictionary(Of String, Object)
        Get
            ' Rebuilt only when construction or a setter has left the cache Nothing. The four keys
            ' match the FieldInfo names and order.
            If _items Is Nothing Then
                _items = New System.Collections.Generic.Dictionary(Of String, Object)
                _items.Add("AdjustDate", _adjustDate)
                _items.Add("Title", _title)
                _items.Add("AuditNote", _auditNote)
                _items.Add("FullName", _fullName)
            End If
            Return _items
        End Get
    End Property

#End Region

#Region " Shared Members "
    Private Shared _empty As AuditLogAdjustment
    Public Shared ReadOnly Property Empty() As AuditLogAdjustment
        Get
            ' Created once and shared. Its properties stay settable, so a change through one
            ' caller is seen by all later callers.
            If _empty Is Nothing Then
                _empty = New AuditLogAdjustment
                With _empty
                    .AdjustDate = MxConstants.DATETIME_NULL
                    .Title = String.Empty
                    .AuditNote = String.Empty
                    .FullName = String.Empty
                End With
            End If
            Return _empty
        End Get
    End Property

    ''' <summary>
    ''' Same order as Items and the field-wise constructor. The array is returned itself, not
    ''' copied.
    ''' </summary>
    Private Shared _fieldInfo() As FieldInformation = {New FieldInformation("AdjustDate", "AdjustDate", GetType(DateTime)), New FieldInformation("Title", "Title", GetType(String)), New FieldInformation("AuditNote", "AuditNote", GetType(String)), New FieldInformation("FullName", "FullName", GetType(String))}
    Public Shared ReadOnly Property FieldInfo() As FieldInformation()
        Get
            Return _fieldInfo
        End Get
    End Property

#End Region
End Class

<Serializable()> _
Public Class AuditLogAdjustmentList
    Inherits System.Collections.Generic.List(Of AuditLogAdjustment)

    Public Sub New()
        MyBase.New()
    End Sub

    Public Sub New(ByVal reader As IDataReader)
        ' An empty result leaves the list empty. The reader is closed once after the last row, and
        ' only if it is still open.
        Do While reader.Read
            Me.Add(New AuditLogAdjustment(reader, False))
        Loop
        If Not reader.IsClosed Then reader.Close()
    End Sub

    Public Sub New(ByVal table As DataTable)
        ' Builds one item per row in table order and leaves the table itself unchanged.
        For Each row As DataRow In table.Rows
            Me.Add(New AuditLogAdjustment(row))
        Next
    End Sub

    Public Function ToBusinessObjectList() As System.Collections.Generic.List(Of MxBusinessObject)
        ' Copies through a snapshot array, so the two lists grow and shrink independently but
        ' share the same item objects.
        Return New System.Collections.Generic.List(Of MxBusinessObject)(Me.ToArray)
    End Function
End Class
