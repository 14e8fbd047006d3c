' Holds a user record with two string fields, built from explicit values, the current row of an
' IDataReader, or an IDictionary. Setters clear the cached Items dictionary so it is rebuilt on
' the next read, Empty is a shared instance holding empty strings, and UserList builds itself by
' reading every row of a reader.
Imports System
Imports System.Data
Imports System.Collections
Imports System.Collections.Generic
Imports RENVATEC.Utilities

<Serializable()> _
Public Class [User]
    Inherits MxBusinessObject

#Region "Properties"

    Private _name As String
    Public Property Name() As String
        Get
            Return _name
        End Get
        Set(ByVal Value As String)
            _name = Value
            _items = Nothing
        End Set
    End Property

    Private _clerkName As String
    Public Property ClerkName() As String
        Get
            Return _clerkName
        End Get
        Set(ByVal Value As String)
            _clerkName = Value
            _items = Nothing
        End Set
    End Property

#End Region

#Region "Constructors"

    Sub New()

    End Sub

    Public Sub New( _
        ByVal name As String, 
        ByVal clerkName As String        )

        _name = name
        _clerkName = clerkName

    End Sub

    ''' <summary>
    ''' Reads the reader's current row only, so the caller must have called Read first. Missing
    ''' values default to Nothing here but to String.Empty in the dictionary constructor.
    ''' </summary>
    Public Sub New(ByVal reader As IDataReader, Optional ByVal closeAfterRead As Boolean = True)

        _name = MxDataUtility.TryGetValueFromReader(Of String)(reader, "Name", Nothing)
        _clerkName = MxDataUtility.TryGetValueFromReader(Of String)(reader, "ClerkName", Nothing)

        If closeAfterRead Then
            reader.Close()
        End If

    End Sub

    Public Sub New(ByVal dictionary As IDictionary)

        _name = MxDataUtility.TryGetValueFromDictionary(dictionary, "Name", String.Empty)
        _clerkName = MxDataUtility.TryGetValueFromDictionary(dictionary, "ClerkName", String.Empty)

    End Sub

#End Region

#Region "Functions and Subs"

    ' Items property
    ' A convenience property that builds a collection of all the
    ' business object's properties and their values and returns them as a dictionary.

    <System.Xml.Serialization.XmlIgnore()> _
    Public Overrides ReadOnly Property Items As Dictionary(Of String, Object)
        Get

            ' Rebuilt only when construction or a setter has left _items as Nothing; holds exactly
            ' the two keys Name and ClerkName.
            If _items Is Nothing Then
                _items = New Dictionary(Of String, Object)
                _items.Add("Name", _name)
                _items.Add("ClerkName", _clerkName)

            End If

            Return _items

        End Get
    End Property
    Private _items As Dictionary(Of String, Object) = Nothing

    Private Shared _empty As [User]

    Public Shared ReadOnly Property Empty As [User]
        Get

            ' Created once and shared; the same instance comes back on every call, so changing
            ' Name or ClerkName on it changes what every caller sees as Empty.
            If _empty Is Nothing Then
                _empty = New [User]()

                With _empty
                    .Name = String.Empty
                    .ClerkName = String.Empty
                End With
            End If

            Return _empty
        End Get
    End Property

#End Region

End Class

''' <summary>
''' Represents a list of User business objects.
''' </summary>
<Serializable()> _
Public Class UserList
    Inherits List(Of [User])

#Region "Constructors"

    ''' <summary>
    ''' Build a new collection.
    ''' </summary>
    Public Sub New()
        MyBase.New()
    End Sub

    ''' <summary>
    ''' Build a new collection from a data reader.
    ''' </summary>
    ''' <param name="reader">A DataReader containing a collection of items.</param>
    Public Sub New(ByVal reader As IDataReader)
        ' Passes False so the reader stays open across rows; it is closed after the last row
        ' unless already closed, and an empty result gives an empty list.
        Do While reader.Read()
            MyBase.Add(New [User](reader, False))
        Loop

        If (Not reader.IsClosed) Then reader.Close()
    End Sub

#End Region

#Region "Methods"

    ''' <summary>
    ''' Returns a new list, typed as the base class, holding the same User references.
    ''' </summary>
    Public Function ToBusinessObjectList() As List(Of MxBusinessObject)
        Return New List(Of MxBusinessObject)(ToArray())
    End Function

#End Region

End Class
