' Holds one absence reason record: an ID, a name, an export code, and paid and scheduler-display
' flags. Instances come from a value list, the current row of a data reader, a dictionary keyed by
' property name, or another instance. The loading constructors assign fields directly. Setters act
' only on a real change: they raise OnPropertyChanged and drop the cached Items dictionary, which
' Items rebuilds from the fields on its next read. Empty supplies a shared placeholder, and
' PropertyInformation supplies the ordered property metadata.
Imports Brinofen.Common.Domain
Imports Brinofen.Common.Data

Imports RENVATEC.Utilities
Imports System.ComponentModel

Namespace Labour
    <Serializable()> _
    Public Class AbsenceReason
        Inherits EntityBase

#Region " Private Members "

        <DebuggerBrowsableAttribute(DebuggerBrowsableState.Never)> _
        Private _absenceReasonID As Integer

        <DebuggerBrowsableAttribute(DebuggerBrowsableState.Never)> _
        Private _absenceReason As String

        <DebuggerBrowsableAttribute(DebuggerBrowsableState.Never)> _
        Private _exportCode As String

        <DebuggerBrowsableAttribute(DebuggerBrowsableState.Never)> _
        Private _isPaid As Boolean

        <DebuggerBrowsableAttribute(DebuggerBrowsableState.Never)> _
        Private _displayInScheduler As Boolean

        ''' <summary>
        ''' Backing store for Empty; it is created on first access and then shared by every caller.
        ''' </summary>
        <DebuggerBrowsableAttribute(DebuggerBrowsableState.Never)> _
        Private Shared _empty As AbsenceReason

#End Region 'Private Members

#Region " Public Properties "

        Public Overridable Property AbsenceReasonID() As Integer
            Get
                Return _absenceReasonID
            End Get
            Set(ByVal value As Integer)
                ' An Integer boxed by CObj is never Nothing, so of the three clauses only Not
                ' Equals can be true. Setting 12 over 12 does nothing, while setting 13 over 12
                ' stores it, raises the notification and clears the cache. The Boolean setters
                ' below follow the same rule.
                If CObj(_absenceReasonID) Is Nothing AndAlso CObj(value) IsNot Nothing OrElse CObj(value) IsNot Nothing AndAlso Not _absenceReasonID.Equals(value) OrElse CObj(value) Is Nothing AndAlso CObj(_absenceReasonID) IsNot Nothing Then
                    _absenceReasonID = value
                    OnPropertyChanged("AbsenceReasonID")
                    ' Clearing the cache makes the next Items read rebuild from the fields;
                    ' without this, Items would keep returning the old value.
                    _items = Nothing
                End If
            End Set
        End Property

        Public Overridable Property AbsenceReason() As String
            Get
                Return _absenceReason
            End Get
            Set(ByVal value As String)
                ' AndAlso binds tighter than OrElse, and the first clause catches a Nothing field,
                ' so Equals only runs on a non-Nothing _absenceReason. Equals is ordinal and
                ' case-sensitive: changing "A" to "a" counts as a change, while Nothing to Nothing
                ' does not.
                If _absenceReason Is Nothing AndAlso value IsNot Nothing OrElse value IsNot Nothing AndAlso Not _absenceReason.Equals(value) OrElse value Is Nothing AndAlso _absenceReason IsNot Nothing Then
                    _absenceReason = value
                    OnPropertyChanged("AbsenceReason")
                    _items = Nothing
                End If
            End Set
        End Property

        Public Overridable Property ExportCode() As String
            Get
                Return _exportCode
            End Get
            Set(ByVal value As String)
                If _exportCode Is Nothing AndAlso value IsNot Nothing OrElse value IsNot Nothing AndAlso Not _exportCode.Equals(value) OrElse value Is Nothing AndAlso _exportCode IsNot Nothing Then
                    _exportCode = value
                    OnPropertyChanged("ExportCode")
                    _items = Nothing
                End If
            End Set
        End Property

        Public Overridable Property IsPaid() As Boolean
            Get
                Return _isPaid
            End Get
            Set(ByVal value As Boolean)
                If CObj(_isPaid) Is Nothing AndAlso CObj(value) IsNot Nothing OrElse CObj(value) IsNot Nothing AndAlso Not _isPaid.Equals(value) OrElse CObj(value) Is Nothing AndAlso CObj(_isPaid) IsNot Nothing Then
                    _isPaid = value
                    OnPropertyChanged("IsPaid")
                    _items = Nothing
                End If
            End Set
        End Property

        Public Overridable Property DisplayInScheduler() As Boolean
            Get
                Return _displayInScheduler
            End Get
            Set(ByVal value As Boolean)
                If CObj(_displayInScheduler) Is Nothing AndAlso CObj(value) IsNot Nothing OrElse CObj(value) IsNot Nothing AndAlso Not _displayInScheduler.Equals(value) OrElse CObj(value) Is Nothing AndAlso CObj(_displayInScheduler) IsNot Nothing Then
                    _displayInScheduler = value
                    OnPropertyChanged("DisplayInScheduler")
                    _items = Nothing
                End If
            End Set
        End Property

#End Region 'Public Properties

#Region " Constructors "

        Public Sub New()
        End Sub

        ''' <summary>
        ''' Assigns the fields directly rather than through the properties, so no change
        ''' notification is raised and the Items cache stays unbuilt.
        ''' </summary>
        Public Sub New(ByVal absenceReasonID As Integer, ByVal absenceReason As String, ByVal exportCode As String, ByVal isPaid As Boolean, ByVal displayInScheduler As Boolean)
            _absenceReasonID = absenceReasonID
            _absenceReason = absenceReason
            _exportCode = exportCode
            _isPaid = isPaid
            _displayInScheduler = displayInScheduler
        End Sub

        ''' <summary>
        ''' Reads only the row the reader is already on and then closes the reader, so call Read
        ''' first and do not use this overload when more rows follow.
        ''' </summary>
        Public Sub New(ByVal reader As IDataReader)
            Me.New(reader, True)
        End Sub

        Public Sub New(ByVal reader As IDataReader, ByVal closeAfterRead As Boolean)
            ' The third argument is the fallback handed to DataHelper: Integer.MinValue for the
            ' ID, matching Empty, and Nothing for strings. The dictionary constructor passes
            ' String.Empty for strings instead, so the two loaders can give different results for
            ' the same absent value.
            _absenceReasonID = DataHelper.TryGetValueFromReader(Of Integer)(reader, "AbsenceReasonID", Integer.MinValue)
            _absenceReason = DataHelper.TryGetValueFromReader(Of String)(reader, "AbsenceReason", Nothing)
            _exportCode = DataHelper.TryGetValueFromReader(Of String)(reader, "ExportCode", Nothing)
            _isPaid = DataHelper.TryGetValueFromReader(Of Boolean)(reader, "IsPaid", False)
            _displayInScheduler = DataHelper.TryGetValueFromReader(Of Boolean)(reader, "DisplayInScheduler", False)

            ' Pass False when the reader still has rows to process; the list classes in this
            ' namespace do this for each item and close the reader once themselves.
            If closeAfterRead Then
                reader.Close()
            End If
        End Sub

        Public Sub New(ByVal dictionary As IDictionary)
            _absenceReasonID = DataHelper.TryGetValueFromDictionary(Of Integer)(dictionary, "AbsenceReasonID", Integer.MinValue)
            _absenceReason = DataHelper.TryGetValueFromDictionary(Of String)(dictionary, "AbsenceReason", String.Empty)
            _exportCode = DataHelper.TryGetValueFromDictionary(Of String)(dictionary, "ExportCode", String.Empty)
            _isPaid = DataHelper.TryGetValueFromDictionary(Of Boolean)(dictionary, "IsPaid", False)
            _displayInScheduler = DataHelper.TryGetValueFromDictionary(Of Boolean)(dictionary, "DisplayInScheduler", False)
        End Sub

        ''' <summary>
        ''' Copies through the property setters, so each value that differs from the type default
        ''' (ID 0, Nothing strings, False flags) raises OnPropertyChanged on the new instance. For
        ''' example, a source with ID 5 and IsPaid False raises it for the ID but not for IsPaid. A
        ''' Nothing source throws NullReferenceException.
        ''' </summary>
        Public Sub New(ByVal source As AbsenceReason)
            AbsenceReasonID = source.AbsenceReasonID
            AbsenceReason = source.AbsenceReason
            ExportCode = source.ExportCode
            IsPaid = source.IsPaid
            DisplayInScheduler = source.DisplayInScheduler
        End Sub

        Private _items As Dictionary(Of String, Object)
        ''' <summary>
        ''' Lazily built snapshot of the field values, keyed by the same names PropertyInformation
        ''' uses. Every setter sets _items to Nothing so a change shows on the next read. XmlIgnore
        ''' keeps it out of XML serialization.
        ''' </summary>
        <Xml.Serialization.XmlIgnore()> _
        Public Overrides ReadOnly Property Items() As System.Collections.Generic.Dictionary(Of String, Object)
            Get
                If _items Is Nothing Then
                    _items = New Dictionary(Of String, Object)
                    _items.Add("AbsenceReasonID", _absenceReasonID)
                    _items.Add("AbsenceReason", _absenceReason)
                    _items.Add("ExportCode", _exportCode)
                    _items.Add("IsPaid", _isPaid)
                    _items.Add("DisplayInScheduler", _displayInScheduler)
                End If
                Return _items
            End Get
        End Property

#End Region 'Constructors

#Region " Public Methods "

        ''' <summary>
        ''' Built once through the property setters and then returned as the same instance on each
        ''' call, so a change made to its properties is seen by every later caller of Empty.
        ''' </summary>
        Public Shared ReadOnly Property [Empty]() As AbsenceReason
            Get
                If _empty Is Nothing Then
                    _empty = New AbsenceReason
                    With _empty
                        .AbsenceReasonID = Integer.MinValue
                        .AbsenceReason = String.Empty
                        .ExportCode = String.Empty
                        .IsPaid = False
                        .DisplayInScheduler = False
                    End With
                End If
                Return _empty
            End Get
        End Property

        ''' <summary>
        ''' Collects the public properties by name in the same order as the Items keys and the value
        ''' constructor. GetProperty returns Nothing for an unknown name, so a renamed property must
        ''' also be renamed in these strings.
        ''' </summary>
        Public Shared Function PropertyInformation() As PropertyInfoCollection
            Dim col As New PropertyInfoCollection()
            Dim t As Type = GetType(AbsenceReason)
            col.Add(t.GetProperty("AbsenceReasonID"))
            col.Add(t.GetProperty("AbsenceReason"))
            col.Add(t.GetProperty("ExportCode"))
            col.Add(t.GetProperty("IsPaid"))
            col.Add(t.GetProperty("DisplayInScheduler"))
            Return col
        End Function

        ''' <summary>
        ''' Returns the full property list unchanged.
        ''' </summary>
        Public Shared Function ReaderPropertyInformation() As PropertyInfoCollection
            Return PropertyInformation()
        End Function

#End Region 'Methods

        ''' <summary>
        ''' Same value as AbsenceReasonID, so Empty and any instance loaded with the
        ''' Integer.MinValue fallback share the key Integer.MinValue.
        ''' </summary>
        Public ReadOnly Property Key() As Integer
            Get
                Return Me.AbsenceReasonID
            End Get
        End Property

    End Class
End Namespace
