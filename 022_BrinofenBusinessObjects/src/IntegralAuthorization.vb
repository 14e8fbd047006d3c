''' <summary>
''' Carries one set of authorization details: a Guid token, company, division, department and
''' employee identifiers, and an employee password, all as plain strings except the token. An
''' instance is built from explicit values, a reader row, a dictionary or another instance. As in
''' the other entities, each setter clears the cached Items dictionary so Items reflects the current
''' fields, and a shared Empty instance holds blank values. IntegralAuthorizationList builds one
''' instance per reader row, keeps the reader open across rows, and closes it at the end.
''' </summary>
<Serializable()> _
Public Class IntegralAuthorization
    Inherits MxBusinessObject

#Region " Fields "

    ''' <summary>
    ''' Cache for Items. It is Nothing until Items is first read, and again after any setter runs.
    ''' </summary>
    Private _items As Dictionary(Of String, Object)

#End Region

#Region " Properties "

    ''' <summary>
    ''' These property names are lower camel case. The Items keys, reader columns and dictionary
    ''' keys use exactly the same spelling.
    ''' </summary>
    Public Property token As Guid
        Get
            Return _token
        End Get
        Set(value As Guid)
            _token = value
            _items = Nothing
        End Set
    End Property
    Private _token As Guid

    Public Property companyID As String
        Get
            Return _companyID
        End Get
        Set(value As String)
            _companyID = value
            _items = Nothing
        End Set
    End Property
    Private _companyID As String

    Public Property divisionID As String
        Get
            Return _divisionID
        End Get
        Set(value As String)
            _divisionID = value
            _items = Nothing
        End Set
    End Property
    Private _divisionID As String

    Public Property departmentID As String
        Get
            Return _departmentID
        End Get
        Set(value As String)
            _departmentID = value
            _items = Nothing
        End Set
    End Property
    Private _departmentID As String

    Public Property employeeID As String
        Get
            Return _employeeID
        End Get
        Set(value As String)
            _employeeID = value
            _items = Nothing
        End Set
    End Property
    Private _employeeID As String

    Public Property employeePassword As String
        Get
            Return _employeePassword
        End Get
        Set(value As String)
            _employeePassword = value
            _items = Nothing
        End Set
    End Property
    Private _employeePassword As String

#End Region

#Region " Constructors "

    ''' <summary>
    ''' Instantiates a default integralAuthorization against which to bind a control and set its properties
    ''' </summary>
    Public Sub New()
    End Sub

    ''' <summary>
    ''' Instantiates a fully populated integralAuthorization entity/object
    ''' </summary>
    Public Sub New(token As Guid, companyID As String, divisionID As String, departmentID As String, employeeID As String, employeePassword As String)
        _token = token
        _companyID = companyID
        _divisionID = divisionID
        _departmentID = departmentID
        _employeeID = employeeID
        _employeePassword = employeePassword
    End Sub

    ''' <summary>
    ''' Instantiates a fully populated integralAuthorization entity/object using a reader
    ''' </summary>
    Public Sub New(reader As System.Data.IDataReader, Optional closeAfterRead As Boolean = True)
        ' Passing Nothing as the Guid fallback means Guid's default value, which is also the value
        ' Empty assigns. A token read as the fallback therefore equals Empty's token.
        _token = RENVATEC.Utilities.MxDataUtility.TryGetValueFromReader(Of Guid)(reader, "token", Nothing)
        _companyID = RENVATEC.Utilities.MxDataUtility.TryGetValueFromReader(Of String)(reader, "companyID", Nothing)
        _divisionID = RENVATEC.Utilities.MxDataUtility.TryGetValueFromReader(Of String)(reader, "divisionID", Nothing)
        _departmentID = RENVATEC.Utilities.MxDataUtility.TryGetValueFromReader(Of String)(reader, "departmentID", Nothing)
        _employeeID = RENVATEC.Utilities.MxDataUtility.TryGetValueFromReader(Of String)(reader, "employeeID", Nothing)
        _employeePassword = RENVATEC.Utilities.MxDataUtility.TryGetValueFromReader(Of String)(reader, "employeePassword", Nothing)
        ' Closes after one row by default. The list passes False so it can keep reading.
        If closeAfterRead Then
            reader.Close()
        End If
    End Sub

    ''' <summary>
    ''' Instantiates a fully populated integralAuthorization entity/object using a dictionary
    ''' </summary>
    Public Sub New(ByVal dictionary As IDictionary)
        _token = RENVATEC.Utilities.MxDataUtility.TryGetValueFromDictionary(Of Guid)(dictionary, "token", Nothing)
        ' Strings fall back to String.Empty here but to Nothing in the reader constructor.
        _companyID = RENVATEC.Utilities.MxDataUtility.TryGetValueFromDictionary(Of String)(dictionary, "companyID", String.Empty)
        _divisionID = RENVATEC.Utilities.MxDataUtility.TryGetValueFromDictionary(Of String)(dictionary, "divisionID", String.Empty)
        _departmentID = RENVATEC.Utilities.MxDataUtility.TryGetValueFromDictionary(Of String)(dictionary, "departmentID", String.Empty)
        _employeeID = RENVATEC.Utilities.MxDataUtility.TryGetValueFromDictionary(Of String)(dictionary, "employeeID", String.Empty)
        _employeePassword = RENVATEC.Utilities.MxDataUtility.TryGetValueFromDictionary(Of String)(dictionary, "employeePassword", String.Empty)
    End Sub

    ''' <summary>
    ''' Copies through the setters, so each assignment clears _items, which is already Nothing on a
    ''' new instance. A Nothing source throws NullReferenceException on the first read. The Guid is
    ''' copied by value and the strings are shared; .NET strings cannot be changed, so neither
    ''' instance can alter the other's values.
    ''' </summary>
    Public Sub New(ByVal source As IntegralAuthorization)
        token = source.token
        companyID = source.companyID
        divisionID = source.divisionID
        departmentID = source.departmentID
        employeeID = source.employeeID
        employeePassword = source.employeePassword
    End Sub

#End Region

#Region " Base Overrides/Implementations "

    ''' <summary>
    ''' Gets a collection containing the property name (Key), and value (Value) for each of the public properties in this object
    ''' </summary>
    <System.Xml.Serialization.XmlIgnore()> _
    Public Overrides ReadOnly Property Items() As System.Collections.Generic.Dictionary(Of String, Object)
        Get
            ' Rebuilt from the current fields whenever a setter has cleared it. Each key is
            ' spelled like its property.
            If _items Is Nothing Then
                _items = New Dictionary(Of String, Object)()
                _items.Add("token", _token)
                _items.Add("companyID", _companyID)
                _items.Add("divisionID", _divisionID)
                _items.Add("departmentID", _departmentID)
                _items.Add("employeeID", _employeeID)
                _items.Add("employeePassword", _employeePassword)
            End If
            Return _items
        End Get
    End Property

    Public Shared ReadOnly Property Empty() As IntegralAuthorization
        Get
            If _empty Is Nothing Then
                ' Created on the first call and reused afterwards, so a property set on it changes
                ' the shared instance for every caller.
                _empty = New IntegralAuthorization()
                With _empty
                    ' Assigning Nothing gives the Guid its default value, the same value the
                    ' reader and dictionary constructors fall back to.
                    .token = Nothing
                    .companyID = String.Empty
                    .divisionID = String.Empty
                    .departmentID = String.Empty
                    .employeeID = String.Empty
                    .employeePassword = String.Empty
                End With
            End If
            Return _empty
        End Get
    End Property
    Private Shared _empty As IntegralAuthorization

#End Region

End Class

''' <summary>
''' List of IntegralAuthorization that can be filled with one instance per reader row, and converted
''' into a base-typed list.
''' </summary>
<Serializable()> _
Public Class IntegralAuthorizationList
    Inherits System.Collections.Generic.List(Of IntegralAuthorization)

#Region " Constructors "

    ''' <summary>
    ''' Instantiates an empty integralAuthorization collection
    ''' </summary>
    Public Sub New()
    End Sub

    ''' <summary>
    ''' Instantiates a fully populated integralAuthorization collection using a reader
    ''' </summary>
    Public Sub New(reader As System.Data.IDataReader)
        ' Read moves to each row in turn. False keeps each constructor from closing the reader
        ' before the remaining rows are read.
        Do While reader.Read
            MyBase.Add(New IntegralAuthorization(reader, False))
        Loop
        ' Always closes the reader after the last row, unless it was already closed.
        If reader.IsClosed = False Then reader.Close()
    End Sub

#End Region

#Region " Methods "

    ''' <summary>
    ''' Gets the business objects as a generic object list
    ''' </summary>
    Public Function ToBusinessObjectList() As List(Of MxBusinessObject)
        ' A new list of the base type holding the same instances, so membership changes are
        ' independent but changes to an instance are not.
        Return New List(Of MxBusinessObject)(ToArray())
    End Function

#End Region

End Class
