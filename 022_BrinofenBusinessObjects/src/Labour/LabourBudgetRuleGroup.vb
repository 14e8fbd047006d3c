' Models a labour budget rule group that carries a fixed flag and a fixed value, with
' Double.MinValue as the fallback when no FixedValue is supplied. An instance can be built from a
' data reader row, a dictionary, another instance or defaults. Setters raise change notification
' only on a real change and drop the cached Items dictionary. The companion list fills itself row
' by row from one reader, clones itself item by item, and can expose itself again as a reader
' through the reflected property set.
Imports RENVATEC.Utilities
Imports Brinofen.BusinessObjects.BaseSystem.Rules
Imports System.Xml.Serialization

Namespace Labour
    <Serializable()> _
    Public Class LabourBudgetRuleGroup
        Inherits RuleGroupBase

#Region " Constructors "
        Public Sub New()
        End Sub

        Public Sub New(ByVal [fixed] As Boolean,
                       ByVal fixedValue As Double)
            _fixed = [fixed]
            _fixedValue = fixedValue
        End Sub

        Public Sub New(ByVal reader As System.Data.IDataReader)
            Me.New(reader, True)
        End Sub

        ''' <summary>
        ''' Reads only the row the reader is already on and never calls Read. The one-argument
        ''' overload passes True and so closes the reader after one row, while the list passes False
        ''' to keep it open between rows.
        ''' </summary>
        Public Sub New(ByVal reader As System.Data.IDataReader, ByVal closeAfterRead As Boolean)
            _fixed = MxDataUtility.TryGetValueFromReader(reader, "Fixed", False)
            _fixedValue = MxDataUtility.TryGetValueFromReader(reader, "FixedValue", Double.MinValue)

            If closeAfterRead Then reader.Close()
        End Sub

        Public Sub New(ByVal dictionary As System.Collections.IDictionary)
            _fixed = MxDataUtility.TryGetValueFromDictionary(dictionary, "Fixed", False)
            _fixedValue = MxDataUtility.TryGetValueFromDictionary(dictionary, "FixedValue", Double.MinValue)
        End Sub

        ''' <summary>
        ''' Goes through the setters, which start from False and 0.0, so copying a FixedValue of
        ''' Double.MinValue raises a FixedValue change, while copying False for Fixed raises
        ''' nothing.
        ''' </summary>
        Public Sub New(ByVal source As LabourBudgetRuleGroup)
            Fixed = source.Fixed
            FixedValue = source.FixedValue
        End Sub
#End Region

#Region " Items Dictionary "
        Private _items As Dictionary(Of String, Object)

        <XmlIgnore()> _
        Public Overrides ReadOnly Property Items() As System.Collections.Generic.Dictionary(Of String, Object)
            Get
                ' Holds boxed copies of the two values as they were when the dictionary was built,
                ' so the setters must clear it on each real change.
                If _items Is Nothing Then
                    _items = New Dictionary(Of String, Object)()
                    _items.Add("Fixed", _fixed)
                    _items.Add("FixedValue", _fixedValue)
                End If
                Return _items
            End Get
        End Property
#End Region


#Region " Properties "
        Private _fixed As Boolean
        Public Overridable Property [Fixed]() As Boolean
            Get
                Return _fixed
            End Get
            Set(ByVal value As Boolean)
                ' Boxing a Boolean never yields Nothing, so the whole test reduces to Not
                ' _fixed.Equals(value). Assigning the current value does nothing, and only a
                ' change raises PropertyChanged and clears the cache.
                If CObj(_fixed) Is Nothing AndAlso CObj(value) IsNot Nothing OrElse (CObj(value) IsNot Nothing AndAlso Not _fixed.Equals(value)) OrElse (CObj(value) Is Nothing AndAlso CObj(_fixed) IsNot Nothing) Then
                    _fixed = value
                    OnPropertyChanged("Fixed")
                    _items = Nothing
                End If
            End Set
        End Property

        Private _fixedValue As Double
        Public Overridable Property FixedValue() As Double
            Get
                Return _fixedValue
            End Get
            Set(ByVal value As Double)
                ' This test reduces the same way, to Not _fixedValue.Equals(value): 5.0 over 5.0
                ' does nothing, and 7.5 over 5.0 notifies. Double.Equals treats NaN as equal to
                ' NaN, so NaN over NaN does nothing.
                If CObj(_fixedValue) Is Nothing AndAlso CObj(value) IsNot Nothing OrElse (CObj(value) IsNot Nothing AndAlso Not _fixedValue.Equals(value)) OrElse (CObj(value) Is Nothing AndAlso CObj(_fixedValue) IsNot Nothing) Then
                    _fixedValue = value
                    OnPropertyChanged("FixedValue")
                    _items = Nothing
                End If
            End Set
        End Property
#End Region


#Region " Static - Empty "
        Private Shared _empty As LabourBudgetRuleGroup

        Public Shared ReadOnly Property Empty() As LabourBudgetRuleGroup
            Get

                ' Built once and shared by all callers; setting Double.MinValue over the initial
                ' 0.0 raises one FixedValue notification during this first build.
                If _empty Is Nothing Then
                    _empty = New LabourBudgetRuleGroup()
                    With _empty
                        .[Fixed] = False
                        .FixedValue = Double.MinValue
                    End With
                End If

                Return _empty
            End Get
        End Property
#End Region

#Region " Static - Property Information "
        Public Shared Function PropertyInformation() As RENVATEC.Utilities.PropertyInfoCollection
            Dim properties As New PropertyInfoCollection()
            Dim type As Type = GetType(LabourBudgetRuleGroup)

            ' Properties are looked up by name through reflection, so renaming a property without
            ' updating these strings makes GetProperty return Nothing.
            properties.Add(type.GetProperty("Fixed"))
            properties.Add(type.GetProperty("FixedValue"))

            Return properties
        End Function

        'default property info
        Public Shared Function ReaderPropertyInformation() As PropertyInfoCollection
            Return PropertyInformation()
        End Function

#End Region

    End Class

    <Serializable()> _
    Public Class LabourBudgetRuleGroupList
        Inherits List(Of LabourBudgetRuleGroup)

#Region " Constructors "
        Public Sub New()
        End Sub

        Public Sub New(ByVal reader As System.Data.IDataReader)
            Me.New(reader, True)
        End Sub

        Public Sub New(ByVal reader As System.Data.IDataReader, ByVal closeAfterRead As Boolean)
            ' Each row becomes one item, and a reader with no rows leaves the list empty. The
            ' reader is closed only when asked and only if it is still open.
            While reader.Read()
                Add(New LabourBudgetRuleGroup(reader, False))
            End While
            If Not reader.IsClosed Then
                If closeAfterRead Then
                    reader.Close()
                End If
            End If
        End Sub

#End Region

#Region " Methods "
        Public Function ToBaseList() As List(Of Common.Domain.EntityBase)
            ' The new list holds the same item references, unlike Copy, which clones each item so
            ' that edits to the copy leave this list untouched.
            Return New List(Of Common.Domain.EntityBase)(ToArray())
        End Function

        Public Function CreateReader() As RENVATEC.Utilities.MxBusinessObjectDataReader(Of LabourBudgetRuleGroup)
            ' Hands the reader the Fixed and FixedValue property set that
            ' ReaderPropertyInformation returns.
            Return New MxBusinessObjectDataReader(Of LabourBudgetRuleGroup)(Me, LabourBudgetRuleGroup.ReaderPropertyInformation)
        End Function

        Public Function Copy() As LabourBudgetRuleGroupList
            Dim list As New LabourBudgetRuleGroupList()

            For Each item As LabourBudgetRuleGroup In Me
                list.Add(New LabourBudgetRuleGroup(item))
            Next

            Return list
        End Function
#End Region

    End Class
End Namespace
