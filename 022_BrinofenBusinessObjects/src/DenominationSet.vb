''' <summary>
''' Flags marking which denominations are in use, plus a separate Denominations list. Nothing
''' here ties the flags to the list.
''' </summary>
Public Class DenominationSet

    ''' <summary>
    ''' Holds a list of denomination entries alongside a fixed set of Boolean flags, one per Maj or
    ''' Min name, as plain state with no logic linking them. The list is created once in the
    ''' constructor and handed out by reference, while each flag is a get/set pair over its own
    ''' private field. No member depends on another being called first, so the flags and the list
    ''' can be read or changed in any order after construction.
    ''' </summary>
    Private _denominations As ArrayList

    ''' <summary>
    ''' Builds the only ArrayList this instance ever holds; because _denominations is assigned
    ''' nowhere else, every read of Denominations returns this same object, so a reference a caller
    ''' keeps stays in step with later adds and removes made through any other reference.
    ''' </summary>
    Public Sub New()
        MyBase.New()
        ' A new ArrayList starts empty, so Denominations.Count is 0 right after construction until
        ' a caller adds items.
        _denominations = New ArrayList
    End Sub

    ''' <summary>
    ''' Returns the live list, never Nothing; callers add and remove items on it directly.
    ''' </summary>
    Public ReadOnly Property Denominations As ArrayList
        Get
            ' ArrayList is untyped, so items are stored and returned as Object with no check on
            ' what is added, Nothing included; readers must cast each item and handle whatever
            ' type another caller inserted.
            Return _denominations
        End Get
    End Property

#Region "Public properties and properties set or get values"

    ''' <summary>
    ''' Each flag is independent and starts False; no setter validates or touches the
    ''' Denominations list.
    ''' </summary>
    Public Property Maj500000 As Boolean
        Get
            Return _maj500000
        End Get
        Set(value As Boolean)
            ' The setter keeps only the latest value and raises no event, so code that shows or
            ' depends on these flags learns of a change only by reading the property again.
            _maj500000 = value
        End Set
    End Property
    ''' <summary>
    ''' Each backing field is declared right after its property and is read and written only by that
    ''' property's accessors.
    ''' </summary>
    Private _maj500000 As Boolean

    Public Property Maj200000 As Boolean
        Get
            Return _maj200000
        End Get
        Set(value As Boolean)
            _maj200000 = value
        End Set
    End Property
    Private _maj200000 As Boolean

    Public Property Maj100000 As Boolean
        Get
            Return _maj100000
        End Get
        Set(value As Boolean)
            _maj100000 = value
        End Set
    End Property
    Private _maj100000 As Boolean

    Public Property Maj50000 As Boolean
        Get
            Return _maj50000
        End Get
        Set(value As Boolean)
            _maj50000 = value
        End Set
    End Property
    Private _maj50000 As Boolean

    Public Property Maj20000 As Boolean
        Get
            Return _maj20000
        End Get
        Set(value As Boolean)
            _maj20000 = value
        End Set
    End Property
    Private _maj20000 As Boolean

    Public Property Maj10000 As Boolean
        Get
            Return _maj10000
        End Get
        Set(value As Boolean)
            _maj10000 = value
        End Set
    End Property
    Private _maj10000 As Boolean

    Public Property Maj5000 As Boolean
        Get
            Return _maj5000
        End Get
        Set(value As Boolean)
            _maj5000 = value
        End Set
    End Property
    Private _maj5000 As Boolean

    Public Property Maj2000 As Boolean
        Get
            Return _maj2000
        End Get
        Set(value As Boolean)
            _maj2000 = value
        End Set
    End Property
    Private _maj2000 As Boolean


    ''' <summary>
    ''' MajHalf and MajQuarter belong to the Maj group and behave exactly like the other flags;
    ''' their position in the class has no effect on any value.
    ''' </summary>
    Public Property MajHalf As Boolean
        Get
            Return _majHalf
        End Get
        Set(value As Boolean)
            _majHalf = value
        End Set
    End Property
    Private _majHalf As Boolean


    Public Property MajQuarter As Boolean
        Get
            Return _majQuarter
        End Get
        Set(value As Boolean)
            _majQuarter = value
        End Set
    End Property
    Private _majQuarter As Boolean


    Public Property Maj1000 As Boolean
        Get
            Return _maj1000
        End Get
        Set(value As Boolean)
            _maj1000 = value
        End Set
    End Property
    Private _maj1000 As Boolean


    Public Property Maj500 As Boolean
        Get
            Return _maj500
        End Get
        Set(value As Boolean)
            _maj500 = value
        End Set
    End Property
    Private _maj500 As Boolean


    Public Property Maj200 As Boolean
        Get
            Return _maj200
        End Get
        Set(value As Boolean)
            _maj200 = value
        End Set
    End Property
    Private _maj200 As Boolean


    Public Property Maj100 As Boolean
        Get
            Return _maj100
        End Get
        Set(value As Boolean)
            _maj100 = value
        End Set
    End Property
    Private _maj100 As Boolean


    Public Property Maj50 As Boolean
        Get
            Return _maj50
        End Get
        Set(value As Boolean)
            _maj50 = value
        End Set
    End Property
    Private _maj50 As Boolean


    Public Property Maj20 As Boolean
        Get
            Return _maj20
        End Get
        Set(value As Boolean)
            _maj20 = value
        End Set
    End Property
    Private _maj20 As Boolean


    Public Property Maj10 As Boolean
        Get
            Return _maj10
        End Get
        Set(value As Boolean)
            _maj10 = value
        End Set
    End Property
    Private _maj10 As Boolean


    Public Property Maj5 As Boolean
        Get
            Return _maj5
        End Get
        Set(value As Boolean)
            _maj5 = value
        End Set
    End Property
    Private _maj5 As Boolean


    Public Property Maj2 As Boolean
        Get
            Return _maj2
        End Get
        Set(value As Boolean)
            _maj2 = value
        End Set
    End Property
    Private _maj2 As Boolean


    Public Property Maj1 As Boolean
        Get
            Return _maj1
        End Get
        Set(value As Boolean)
            _maj1 = value
        End Set
    End Property
    Private _maj1 As Boolean


    ''' <summary>
    ''' The Min flags form a second group with the same pattern; nothing in the class compares or
    ''' combines a Min flag with a Maj flag, so any rule within or across the two groups is left to
    ''' callers.
    ''' </summary>
    Public Property Min50 As Boolean
        Get
            Return _min50
        End Get
        Set(value As Boolean)
            _min50 = value
        End Set
    End Property
    Private _min50 As Boolean


    Public Property Min25 As Boolean
        Get
            Return _min25
        End Get
        Set(value As Boolean)
            _min25 = value
        End Set
    End Property
    Private _min25 As Boolean


    Public Property Min20 As Boolean
        Get
            Return _min20
        End Get
        Set(value As Boolean)
            _min20 = value
        End Set
    End Property
    Private _min20 As Boolean


    Public Property Min10 As Boolean
        Get
            Return _min10
        End Get
        Set(value As Boolean)
            _min10 = value
        End Set
    End Property
    Private _min10 As Boolean


    Public Property Min5 As Boolean
        Get
            Return _min5
        End Get
        Set(value As Boolean)
            _min5 = value
        End Set
    End Property
    Private _min5 As Boolean


    Public Property Min2 As Boolean
        Get
            Return _min2
        End Get
        Set(value As Boolean)
            _min2 = value
        End Set
    End Property
    Private _min2 As Boolean


    Public Property Min1 As Boolean
        Get
            Return _min1
        End Get
        Set(value As Boolean)
            _min1 = value
        End Set
    End Property
    ''' <summary>
    ''' Min1 is the last flag; another flag would follow the same property, getter, setter and
    ''' private field pattern and needs no change elsewhere in the class, since no member enumerates
    ''' the flags.
    ''' </summary>
    Private _min1 As Boolean

#End Region
End Class
