Imports Brinofen.Common.Domain

Partial Public Class TransactionCashDeposit
    Inherits EntityBase

#Region "Properties"

    ''' <summary>
    ''' Every String property in this class follows this pattern. A real change raises one
    ''' notification and drops _items. An unchanged value does neither.
    ''' </summary>
    Public Overridable Property FiscalYear() As String
        Get
            ' The getter returns the stored reference unchanged, with no fallback. Until a
            ' non-Nothing value has been set, a caller reads Nothing and has to test for it before
            ' calling members such as Length or Trim.
            Return _fiscalYear
        End Get
        Set(ByVal value As String)
            ' Two Nothing values count as unchanged. An empty string is not Nothing, so moving
            ' from Nothing to "" or from "" to Nothing raises a change.
            If Me._fiscalYear Is Nothing AndAlso value Is Nothing Then Exit Property
            ' The two Is Nothing tests must stay ahead of Equals, because OrElse stops before
            ' Equals can be called on a Nothing field. String.Equals is ordinal and
            ' case-sensitive, so "abc" replaced by "ABC" or by "abc " counts as a change.
            If Me._fiscalYear Is Nothing OrElse value Is Nothing OrElse Me._fiscalYear.Equals(value) = False Then
                ' The field is written before the notification, so a handler that reads FiscalYear
                ' gets the new value.
                Me._fiscalYear = value
                ' This literal is the only name listeners receive. Renaming the property does not
                ' update it, so the two have to be kept in step by hand.
                OnPropertyChanged("FiscalYear")
                ' _items is cleared only after the handlers have run, so anything a handler reads
                ' from _items during the notification still reflects the old value.
                _items = Nothing
            End If
        End Set
    End Property

    ''' <summary>
    ''' Every Date property follows this pattern. For a value type, "= Nothing" compares with the
    ''' type's default, so the default Date is the empty state here.
    ''' </summary>
    Public Overridable Property StartDate() As Date
        Get
            ' Before any assignment this returns the default Date (Date.MinValue). The setters in
            ' this class treat that value as the empty state, not as a real date.
            Return _startDate
        End Get
        Set(ByVal value As Date)
            ' Without this early exit, the next test would see the default on both sides and raise
            ' a change for a value that did not change.
            If Me._startDate = Nothing AndAlso value = Nothing Then Exit Property
            ' Date.Equals compares ticks only. The same clock time with a different DateTimeKind
            ' raises nothing, while a difference of one tick raises a change.
            If Me._startDate = Nothing OrElse value = Nothing OrElse Me._startDate.Equals(value) = False Then
                ' Trace: the field holds the default and a real date arrives. The early exit fails
                ' because value is not the default. The OrElse test then succeeds on its first
                ' operand, so the date is stored without Equals running.
                Me._startDate = value
                ' Because the property is Overridable, an override that replaces this setter
                ' without calling MyBase skips this notification and the clearing of _items below.
                ' An override therefore has to run this body to keep the same behaviour.
                OnPropertyChanged("StartDate")
                ' If OnPropertyChanged throws, this line is never reached. StartDate already holds
                ' the new value, but _items keeps what it had, because nothing here catches the
                ' exception.
                _items = Nothing
            End If
        End Set
    End Property

    ''' <summary>
    ''' StartDate and EndDate can be set in either order. Neither setter compares its value with the
    ''' other date.
    ''' </summary>
    Public Overridable Property EndDate() As Date
        Get
            ' Like StartDate, this returns the default Date until it is set. Any comparison of
            ' EndDate with StartDate sees that default on whichever side is unset.
            Return _endDate
        End Get
        Set(ByVal value As Date)
            ' The Date "=" operator compares ticks and ignores DateTimeKind. A value whose ticks
            ' equal the default therefore counts as empty here, even if its Kind is Utc or Local.
            If Me._endDate = Nothing AndAlso value = Nothing Then Exit Property
            ' Setting the default over a real end date takes this branch through "value =
            ' Nothing". The default is stored and a notification is raised, which is how an end
            ' date is cleared back to empty.
            If Me._endDate = Nothing OrElse value = Nothing OrElse Me._endDate.Equals(value) = False Then
                Me._endDate = value
                OnPropertyChanged("EndDate")
                _items = Nothing
            End If
        End Set
    End Property

    ''' <summary>
    ''' Every Integer property follows this pattern. Here "= Nothing" means 0, so 0 is the empty
    ''' state. Setting 0 over 0 is silent, while setting 0 over 3 raises a change and clears _items.
    ''' </summary>
    Public Overridable Property PeriodNo() As Integer
        Get
            ' This returns 0 until assigned, and 0 is also the value the setter reads as empty.
            Return _periodNo
        End Get
        Set(ByVal value As Integer)
            ' Trace with 0 over 0: both sides equal the Integer default of 0, so the setter
            ' returns before touching the field, OnPropertyChanged or _items.
            If Me._periodNo = Nothing AndAlso value = Nothing Then Exit Property
            ' Trace with 5 over 0: "field = Nothing" is True, so 5 is stored. With 5 over 5,
            ' neither default test holds and Equals returns True, so nothing happens. With 7 over
            ' 5, Equals returns False and the change goes through.
            If Me._periodNo = Nothing OrElse value = Nothing OrElse Me._periodNo.Equals(value) = False Then
                Me._periodNo = value
                OnPropertyChanged("PeriodNo")
                _items = Nothing
            End If
        End Set
    End Property

    ''' <summary>
    ''' The comparison includes the time of day. Setting the same calendar day with a different time
    ''' counts as a change.
    ''' </summary>
    Public Overridable Property CashDepositDate() As Date
        Get
            ' The full Date is returned, including the time of day. Nothing here truncates it to a
            ' date-only value.
            Return _cashDepositDate
        End Get
        Set(ByVal value As Date)
            If Me._cashDepositDate = Nothing AndAlso value = Nothing Then Exit Property
            ' Trace: the field holds a day at 09:00, and the same day at 09:00 plus one
            ' millisecond arrives. Equals finds a difference of 10,000 ticks, so the branch stores
            ' the new value and notifies.
            If Me._cashDepositDate = Nothing OrElse value = Nothing OrElse Me._cashDepositDate.Equals(value) = False Then
                Me._cashDepositDate = value
                OnPropertyChanged("CashDepositDate")
                _items = Nothing
            End If
        End Set
    End Property

    Public Overridable Property OperatorName() As String
        Get
            ' This returns Nothing until a name is set, and an empty string once "" has been
            ' stored. The setter treats these as two distinct states.
            Return _operatorName
        End Get
        Set(ByVal value As String)
            If Me._operatorName Is Nothing AndAlso value Is Nothing Then Exit Property
            ' The comparison is ordinal, so names that look the same but use different Unicode
            ' forms count as different and raise a change. An example is an accented letter stored
            ' as one code point versus a base letter plus a combining mark.
            If Me._operatorName Is Nothing OrElse value Is Nothing OrElse Me._operatorName.Equals(value) = False Then
                Me._operatorName = value
                OnPropertyChanged("OperatorName")
                _items = Nothing
            End If
        End Set
    End Property

    Public Overridable Property AuthorisedBy() As String
        Get
            ' The stored text is returned as given. Nothing here trims it or changes its case.
            Return _authorisedBy
        End Get
        Set(ByVal value As String)
            ' Trace: the field is Nothing and the value is "". The early exit needs both to be
            ' Nothing, so it fails. The next test succeeds on "field Is Nothing", and "" is stored
            ' with a notification.
            If Me._authorisedBy Is Nothing AndAlso value Is Nothing Then Exit Property
            ' A single trailing space or a different line ending is enough for Equals to return
            ' False. A value with no visible difference can still raise a change.
            If Me._authorisedBy Is Nothing OrElse value Is Nothing OrElse Me._authorisedBy.Equals(value) = False Then
                Me._authorisedBy = value
                OnPropertyChanged("AuthorisedBy")
                _items = Nothing
            End If
        End Set
    End Property

    ''' <summary>
    ''' A register number of 0 cannot be told apart from one that was never set, because both match
    ''' Nothing.
    ''' </summary>
    Public Overridable Property RegisterNumber() As Integer
        Get
            ' This returns 0 when the property has never been set.
            Return _registerNumber
        End Get
        Set(ByVal value As Integer)
            ' Negative numbers are not treated as empty, because only 0 matches Nothing. Setting
            ' -1 over 0 is a change, while setting -1 over -1 is silent through Equals.
            If Me._registerNumber = Nothing AndAlso value = Nothing Then Exit Property
            If Me._registerNumber = Nothing OrElse value = Nothing OrElse Me._registerNumber.Equals(value) = False Then
                Me._registerNumber = value
                OnPropertyChanged("RegisterNumber")
                _items = Nothing
            End If
        End Set
    End Property

    ''' <summary>
    ''' Every Double property follows this pattern. Here "= Nothing" means 0.0, and -0.0 also
    ''' matches it, so switching between 0.0 and -0.0 is silent.
    ''' </summary>
    Public Overridable Property RegisterSales() As Double
        Get
            ' The stored Double is returned exactly. This property does no rounding to a number of
            ' decimal places.
            Return _registerSales
        End Get
        Set(ByVal value As Double)
            ' A value as small as 1E-300 is not equal to 0.0. Setting it over an empty field does
            ' not exit here, and the next test stores it as a change.
            If Me._registerSales = Nothing AndAlso value = Nothing Then Exit Property
            ' Equals is exact, with no tolerance. Setting 0.1 + 0.2 (0.30000000000000004) over 0.3
            ' raises a change. Double.Equals also treats NaN as equal to NaN, so NaN over NaN is
            ' silent, even though NaN = NaN is False.
            If Me._registerSales = Nothing OrElse value = Nothing OrElse Me._registerSales.Equals(value) = False Then
                ' The new figure is stored as passed. It is not checked against CashSales,
                ' NetSales or any other property before it is kept.
                Me._registerSales = value
                OnPropertyChanged("RegisterSales")
                _items = Nothing
            End If
        End Set
    End Property

    ''' <summary>
    ''' CashDeposit is stored as given. This setter does not compute it from Dollar200 through
    ''' Cent1, and changing those properties does not update it.
    ''' </summary>
    Public Overridable Property CashDeposit() As Double
        Get
            ' The figure is returned as a Double, and no rounding to cents is applied.
            Return _cashDeposit
        End Get
        Set(ByVal value As Double)
            If Me._cashDeposit = Nothing AndAlso value = Nothing Then Exit Property
            ' Trace: the field holds 150.25 and 150.25 is parsed again from the same text. The
            ' parse gives the same Double, Equals returns True, and no notification fires.
            If Me._cashDeposit = Nothing OrElse value = Nothing OrElse Me._cashDeposit.Equals(value) = False Then
                Me._cashDeposit = value
                OnPropertyChanged("CashDeposit")
                _items = Nothing
            End If
        End Set
    End Property

    Public Overridable Property Cheque() As Double
        Get
            ' This returns 0.0 until a value is assigned.
            Return _cheque
        End Get
        Set(ByVal value As Double)
            If Me._cheque = Nothing AndAlso value = Nothing Then Exit Property
            ' Trace: the field holds 10.0 and 0.0 arrives. The early exit fails because the field
            ' is not 0. "value = Nothing" is True, so 0.0 is stored and notified, returning Cheque
            ' to the empty state.
            If Me._cheque = Nothing OrElse value = Nothing OrElse Me._cheque.Equals(value) = False Then
                Me._cheque = value
                OnPropertyChanged("Cheque")
                _items = Nothing
            End If
        End Set
    End Property

    Public Overridable Property EFTPOS() As Double
        Get
            ' This returns whatever Double was last stored, including special values such as
            ' infinity.
            Return _eFTPOS
        End Get
        Set(ByVal value As Double)
            If Me._eFTPOS = Nothing AndAlso value = Nothing Then Exit Property
            ' PositiveInfinity over PositiveInfinity is silent, because Double.Equals returns True
            ' for it. PositiveInfinity over 0.0 is a change, because the field matches the
            ' default.
            If Me._eFTPOS = Nothing OrElse value = Nothing OrElse Me._eFTPOS.Equals(value) = False Then
                Me._eFTPOS = value
                OnPropertyChanged("EFTPOS")
                _items = Nothing
            End If
        End Set
    End Property

    Public Overridable Property Overing() As Double
        Get
            ' The stored value is returned with its sign. The setter places no sign rule on
            ' Overing.
            Return _overing
        End Get
        Set(ByVal value As Double)
            If Me._overing = Nothing AndAlso value = Nothing Then Exit Property
            ' Trace: -5.0 over 5.0. Neither side is 0, and Equals compares the signed values and
            ' returns False, so -5.0 is stored and notified.
            If Me._overing = Nothing OrElse value = Nothing OrElse Me._overing.Equals(value) = False Then
                Me._overing = value
                OnPropertyChanged("Overing")
                _items = Nothing
            End If
        End Set
    End Property

    Public Overridable Property PettyCash() As Double
        Get
            ' This returns the last stored Double. The setter does no range check, so negatives,
            ' infinities and NaN can all appear here.
            Return _pettyCash
        End Get
        Set(ByVal value As Double)
            If Me._pettyCash = Nothing AndAlso value = Nothing Then Exit Property
            ' Trace: NaN over 0.0. The early exit fails because NaN = 0 is False. The first
            ' operand here ("field = Nothing") is True, so NaN is stored and notified.
            If Me._pettyCash = Nothing OrElse value = Nothing OrElse Me._pettyCash.Equals(value) = False Then
                Me._pettyCash = value
                OnPropertyChanged("PettyCash")
                _items = Nothing
            End If
        End Set
    End Property

    Public Overridable Property CashOver() As Double
        Get
            ' The exact stored bit pattern is returned, with no rounding.
            Return _cashOver
        End Get
        Set(ByVal value As Double)
            If Me._cashOver = Nothing AndAlso value = Nothing Then Exit Property
            ' A literal such as 2.675 is held as the nearest Double, which lies slightly below
            ' 2.675. The setter keeps that pattern unchanged, so any rounding for display has to
            ' be done by the caller.
            If Me._cashOver = Nothing OrElse value = Nothing OrElse Me._cashOver.Equals(value) = False Then
                Me._cashOver = value
                OnPropertyChanged("CashOver")
                _items = Nothing
            End If
        End Set
    End Property

    Public Overridable Property Vouchers() As Double
        Get
            ' This returns the amount only. The count kept in Qty_Vouchers is a separate field.
            Return _vouchers
        End Get
        Set(ByVal value As Double)
            If Me._vouchers = Nothing AndAlso value = Nothing Then Exit Property
            ' Setting Vouchers leaves Qty_Vouchers untouched and notifies only "Vouchers", so a
            ' listener comparing the two must watch both names.
            If Me._vouchers = Nothing OrElse value = Nothing OrElse Me._vouchers.Equals(value) = False Then
                Me._vouchers = value
                OnPropertyChanged("Vouchers")
                _items = Nothing
            End If
        End Set
    End Property

    Public Overridable Property Promo() As Double
        Get
            ' This returns the Promo amount, which is separate from the Qty_Promo field.
            Return _promo
        End Get
        Set(ByVal value As Double)
            If Me._promo = Nothing AndAlso value = Nothing Then Exit Property
            ' Promo and Qty_Promo are never reconciled by these setters. An amount of 12.5 can sit
            ' beside a count of 0 without any notification for Qty_Promo.
            If Me._promo = Nothing OrElse value = Nothing OrElse Me._promo.Equals(value) = False Then
                Me._promo = value
                OnPropertyChanged("Promo")
                _items = Nothing
            End If
        End Set
    End Property

    ''' <summary>
    ''' The same ordinal comparison applies as for FiscalYear, so a change that only affects letter
    ''' case still raises a notification.
    ''' </summary>
    Public Overridable Property Type() As String
        Get
            ' The stored string is returned as set, and there is no list of allowed values.
            Return _type
        End Get
        Set(ByVal value As String)
            If Me._type Is Nothing AndAlso value Is Nothing Then Exit Property
            ' Because String.Equals here is ordinal, the result does not depend on the current
            ' culture. The same pair of strings compares the same way on every machine.
            If Me._type Is Nothing OrElse value Is Nothing OrElse Me._type.Equals(value) = False Then
                Me._type = value
                OnPropertyChanged("Type")
                _items = Nothing
            End If
        End Set
    End Property

    ''' <summary>
    ''' Comments and Comments2 are separate fields. Setting one never touches or notifies the other.
    ''' </summary>
    Public Overridable Property Comments() As String
        Get
            ' The stored comment is returned, or Nothing if none has been set.
            Return _comments
        End Get
        Set(ByVal value As String)
            If Me._comments Is Nothing AndAlso value Is Nothing Then Exit Property
            ' Equals compares content, not reference. Replacing the text with an identical copy
            ' built separately is silent, even though the field would then point to a different
            ' object.
            If Me._comments Is Nothing OrElse value Is Nothing OrElse Me._comments.Equals(value) = False Then
                Me._comments = value
                OnPropertyChanged("Comments")
                _items = Nothing
            End If
        End Set
    End Property

    ''' <summary>
    ''' Dollar200 through Cent1 are independent Doubles. Each setter notifies only its own name, so
    ''' a listener that shows a total must watch every one of them.
    ''' </summary>
    Public Overridable Property Dollar200() As Double
        Get
            ' This returns 0.0 until a value is stored.
            Return _dollar200
        End Get
        Set(ByVal value As Double)
            If Me._dollar200 = Nothing AndAlso value = Nothing Then Exit Property
            If Me._dollar200 = Nothing OrElse value = Nothing OrElse Me._dollar200.Equals(value) = False Then
                Me._dollar200 = value
                ' Only "Dollar200" is passed. A listener bound to CashDeposit gets nothing from
                ' this call, and CashDeposit keeps its stored value.
                OnPropertyChanged("Dollar200")
                _items = Nothing
            End If
        End Set
    End Property

    Public Overridable Property Dollar100() As Double
        Get
            ' This returns the stored Double unchanged.
            Return _dollar100
        End Get
        Set(ByVal value As Double)
            If Me._dollar100 = Nothing AndAlso value = Nothing Then Exit Property
            ' Trace: 3.0 over 3.0. Neither side is 0 and Equals returns True, so the setter makes
            ' no call and _items is kept.
            If Me._dollar100 = Nothing OrElse value = Nothing OrElse Me._dollar100.Equals(value) = False Then
                Me._dollar100 = value
                OnPropertyChanged("Dollar100")
                _items = Nothing
            End If
        End Set
    End Property

    Public Overridable Property Dollar50() As Double
        Get
            ' This returns the stored Double.
            Return _dollar50
        End Get
        Set(ByVal value As Double)
            If Me._dollar50 = Nothing AndAlso value = Nothing Then Exit Property
            ' An Integer argument such as 2 widens to the Double 2.0 before the comparison.
            ' Setting 2 over a stored 2.0 is therefore silent.
            If Me._dollar50 = Nothing OrElse value = Nothing OrElse Me._dollar50.Equals(value) = False Then
                Me._dollar50 = value
                OnPropertyChanged("Dollar50")
                _items = Nothing
            End If
        End Set
    End Property

    Public Overridable Property Dollar20() As Double
        Get
            ' This returns 0.0 when nothing has been stored.
            Return _dollar20
        End Get
        Set(ByVal value As Double)
            If Me._dollar20 = Nothing AndAlso value = Nothing Then Exit Property
            ' Trace: 0 over 4.0. The early exit fails because the field is 4.0. "value = Nothing"
            ' is True, so 0.0 is stored and notified.
            If Me._dollar20 = Nothing OrElse value = Nothing OrElse Me._dollar20.Equals(value) = False Then
                Me._dollar20 = value
                OnPropertyChanged("Dollar20")
                _items = Nothing
            End If
        End Set
    End Property

    Public Overridable Property Dollar10() As Double
        Get
            ' This returns the last stored value.
            Return _dollar10
        End Get
        Set(ByVal value As Double)
            If Me._dollar10 = Nothing AndAlso value = Nothing Then Exit Property
            ' Setting the same value twice in a row raises one notification in total. The second
            ' call reaches Equals, gets True and leaves the state as it was.
            If Me._dollar10 = Nothing OrElse value = Nothing OrElse Me._dollar10.Equals(value) = False Then
                Me._dollar10 = value
                OnPropertyChanged("Dollar10")
                _items = Nothing
            End If
        End Set
    End Property

    Public Overridable Property Dollar5() As Double
        Get
            ' If -0.0 was stored, the getter returns -0.0. The "=" tests in this setter still read
            ' it as empty.
            Return _dollar5
        End Get
        Set(ByVal value As Double)
            If Me._dollar5 = Nothing AndAlso value = Nothing Then Exit Property
            ' Trace: -0.0 over 5.0. The early exit fails because 5.0 is not 0. "value = Nothing"
            ' is True because -0.0 = 0.0, so -0.0 is stored and notified.
            If Me._dollar5 = Nothing OrElse value = Nothing OrElse Me._dollar5.Equals(value) = False Then
                Me._dollar5 = value
                OnPropertyChanged("Dollar5")
                _items = Nothing
            End If
        End Set
    End Property

    Public Overridable Property Dollar2() As Double
        Get
            ' This returns 0.0 until set.
            Return _dollar2
        End Get
        Set(ByVal value As Double)
            If Me._dollar2 = Nothing AndAlso value = Nothing Then Exit Property
            ' Even Double.Epsilon, the smallest positive Double, differs from 0.0. Setting it over
            ' an empty field is a change that stores and notifies.
            If Me._dollar2 = Nothing OrElse value = Nothing OrElse Me._dollar2.Equals(value) = False Then
                Me._dollar2 = value
                OnPropertyChanged("Dollar2")
                _items = Nothing
            End If
        End Set
    End Property

    Public Overridable Property Dollar1() As Double
        Get
            ' This returns the stored Double.
            Return _dollar1
        End Get
        Set(ByVal value As Double)
            If Me._dollar1 = Nothing AndAlso value = Nothing Then Exit Property
            ' Setting 1.0 over 0.9999999999999999 is a change. Equals finds the two Doubles one
            ' unit in the last place apart and returns False.
            If Me._dollar1 = Nothing OrElse value = Nothing OrElse Me._dollar1.Equals(value) = False Then
                Me._dollar1 = value
                OnPropertyChanged("Dollar1")
                _items = Nothing
            End If
        End Set
    End Property

    Public Overridable Property Cent50() As Double
        Get
            ' This returns the stored value, or 0.0 if none was stored.
            Return _cent50
        End Get
        Set(ByVal value As Double)
            If Me._cent50 = Nothing AndAlso value = Nothing Then Exit Property
            ' The number of notifications matches the number of real changes. Repeating a value is
            ' filtered here by Equals, and repeating the empty value is filtered by the early exit
            ' above.
            If Me._cent50 = Nothing OrElse value = Nothing OrElse Me._cent50.Equals(value) = False Then
                Me._cent50 = value
                OnPropertyChanged("Cent50")
                _items = Nothing
            End If
        End Set
    End Property

    Public Overridable Property Cent25() As Double
        Get
            ' This returns the stored Double.
            Return _cent25
        End Get
        Set(ByVal value As Double)
            If Me._cent25 = Nothing AndAlso value = Nothing Then Exit Property
            ' Setting Cent25 notifies only "Cent25". A caller that sets all denominations in turn
            ' causes one notification per property that actually changed, not one for the group.
            If Me._cent25 = Nothing OrElse value = Nothing OrElse Me._cent25.Equals(value) = False Then
                Me._cent25 = value
                OnPropertyChanged("Cent25")
                _items = Nothing
            End If
        End Set
    End Property

    Public Overridable Property Cent20() As Double
        Get
            ' This returns the stored Double, or 0.0.
            Return _cent20
        End Get
        Set(ByVal value As Double)
            If Me._cent20 = Nothing AndAlso value = Nothing Then Exit Property
            ' Trace: 1.5 over 1.5 is silent. Setting 1.25 over 1.5 makes Equals return False, so
            ' 1.25 is stored and _items is cleared.
            If Me._cent20 = Nothing OrElse value = Nothing OrElse Me._cent20.Equals(value) = False Then
                Me._cent20 = value
                OnPropertyChanged("Cent20")
                _items = Nothing
            End If
        End Set
    End Property

    Public Overridable Property Cent10() As Double
        Get
            ' This returns the stored value.
            Return _cent10
        End Get
        Set(ByVal value As Double)
            If Me._cent10 = Nothing AndAlso value = Nothing Then Exit Property
            If Me._cent10 = Nothing OrElse value = Nothing OrElse Me._cent10.Equals(value) = False Then
                Me._cent10 = value
                ' The name string must match this property's name exactly for a listener to tie
                ' the notification to Cent10. The compiler does not check it against the property.
                OnPropertyChanged("Cent10")
                _items = Nothing
            End If
        End Set
    End Property

    Public Overridable Property Cent5() As Double
        Get
            ' This returns the stored Double.
            Return _cent5
        End Get
        Set(ByVal value As Double)
            If Me._cent5 = Nothing AndAlso value = Nothing Then Exit Property
            ' Double.MaxValue is stored like any other value. Setting it over itself is silent
            ' because Equals returns True.
            If Me._cent5 = Nothing OrElse value = Nothing OrElse Me._cent5.Equals(value) = False Then
                Me._cent5 = value
                OnPropertyChanged("Cent5")
                _items = Nothing
            End If
        End Set
    End Property

    Public Overridable Property Cent2() As Double
        Get
            ' This returns 0.0 until assigned.
            Return _cent2
        End Get
        Set(ByVal value As Double)
            If Me._cent2 = Nothing AndAlso value = Nothing Then Exit Property
            ' Trace: 0.02 over 0.0. The early exit fails, "field = Nothing" is True, and 0.02 is
            ' stored as its nearest Double.
            If Me._cent2 = Nothing OrElse value = Nothing OrElse Me._cent2.Equals(value) = False Then
                Me._cent2 = value
                OnPropertyChanged("Cent2")
                _items = Nothing
            End If
        End Set
    End Property

    Public Overridable Property Cent1() As Double
        Get
            ' This returns the stored Double.
            Return _cent1
        End Get
        Set(ByVal value As Double)
            If Me._cent1 = Nothing AndAlso value = Nothing Then Exit Property
            ' Clearing Cent1 back to 0.0 from any non-zero value is a change. Setting 0.0 again
            ' afterwards is silent because of the early exit.
            If Me._cent1 = Nothing OrElse value = Nothing OrElse Me._cent1.Equals(value) = False Then
                Me._cent1 = value
                OnPropertyChanged("Cent1")
                _items = Nothing
            End If
        End Set
    End Property

    Public Overridable Property ActualDateTime() As Date
        Get
            ' This returns the stored Date with its time and Kind. The default Date stands for a
            ' value that was never set.
            Return _actualDateTime
        End Get
        Set(ByVal value As Date)
            If Me._actualDateTime = Nothing AndAlso value = Nothing Then Exit Property
            ' Trace: the field holds a time, and the same instant with a different Kind arrives.
            ' Equals compares ticks only and returns True, so the Kind held in the field is not
            ' replaced.
            If Me._actualDateTime = Nothing OrElse value = Nothing OrElse Me._actualDateTime.Equals(value) = False Then
                Me._actualDateTime = value
                OnPropertyChanged("ActualDateTime")
                _items = Nothing
            End If
        End Set
    End Property

    ''' <summary>
    ''' StatusLocked is a stored Integer only. This setter does not stop any other property from
    ''' changing while it is non-zero.
    ''' </summary>
    Public Overridable Property StatusLocked() As Integer
        Get
            ' The stored number is returned as is. The setter allows any Integer, not only 0 and
            ' 1.
            Return _statusLocked
        End Get
        Set(ByVal value As Integer)
            If Me._statusLocked = Nothing AndAlso value = Nothing Then Exit Property
            ' Trace: 2 over 1. Neither side is 0 and Equals returns False, so 2 is stored and
            ' "StatusLocked" is notified.
            If Me._statusLocked = Nothing OrElse value = Nothing OrElse Me._statusLocked.Equals(value) = False Then
                Me._statusLocked = value
                OnPropertyChanged("StatusLocked")
                _items = Nothing
            End If
        End Set
    End Property

    ''' <summary>
    ''' StatusAuthorised is likewise a stored value. Setting it does not change AuthorisedBy or
    ''' ManagerID, and they do not change it.
    ''' </summary>
    Public Overridable Property StatusAuthorised() As Integer
        Get
            ' This returns the stored Integer, or 0 when unset.
            Return _statusAuthorised
        End Get
        Set(ByVal value As Integer)
            If Me._statusAuthorised = Nothing AndAlso value = Nothing Then Exit Property
            ' Moving from 1 back to 0 goes through "value = Nothing", so it stores 0 and notifies
            ' like any other change.
            If Me._statusAuthorised = Nothing OrElse value = Nothing OrElse Me._statusAuthorised.Equals(value) = False Then
                Me._statusAuthorised = value
                OnPropertyChanged("StatusAuthorised")
                _items = Nothing
            End If
        End Set
    End Property

    ''' <summary>
    ''' CashFloat is stored as given. No setter here adds up FDollar200 through FCent1 into it.
    ''' </summary>
    Public Overridable Property CashFloat() As Double
        Get
            ' This returns the CashFloat figure as it was set.
            Return _cashFloat
        End Get
        Set(ByVal value As Double)
            If Me._cashFloat = Nothing AndAlso value = Nothing Then Exit Property
            ' Setting FDollar200 through FCent1 leaves CashFloat as it was, and setting CashFloat
            ' leaves those properties as they were. Each change notifies only its own name.
            If Me._cashFloat = Nothing OrElse value = Nothing OrElse Me._cashFloat.Equals(value) = False Then
                Me._cashFloat = value
                OnPropertyChanged("CashFloat")
                _items = Nothing
            End If
        End Set
    End Property

    Public Overridable Property CashSales() As Double
        Get
            ' This returns the stored Double.
            Return _cashSales
        End Get
        Set(ByVal value As Double)
            If Me._cashSales = Nothing AndAlso value = Nothing Then Exit Property
            ' CashSales is compared exactly. Two sums of the same figures added in a different
            ' order can differ in the last bit and so raise a change.
            If Me._cashSales = Nothing OrElse value = Nothing OrElse Me._cashSales.Equals(value) = False Then
                Me._cashSales = value
                OnPropertyChanged("CashSales")
                _items = Nothing
            End If
        End Set
    End Property

    ''' <summary>
    ''' Qty_Refunds and Amt_Refunds are set separately. Neither setter checks one against the other,
    ''' so a count of 0 can sit beside a non-zero amount.
    ''' </summary>
    Public Overridable Property Qty_Refunds() As Integer
        Get
            ' This returns the stored count, or 0 when none was set.
            Return _qty_Refunds
        End Get
        Set(ByVal value As Integer)
            If Me._qty_Refunds = Nothing AndAlso value = Nothing Then Exit Property
            ' Trace: 4 over 0. "field = Nothing" is True, so 4 is stored. Amt_Refunds is neither
            ' read nor changed here.
            If Me._qty_Refunds = Nothing OrElse value = Nothing OrElse Me._qty_Refunds.Equals(value) = False Then
                Me._qty_Refunds = value
                OnPropertyChanged("Qty_Refunds")
                _items = Nothing
            End If
        End Set
    End Property

    Public Overridable Property Qty_EFTRefunds() As Integer
        Get
            ' This returns the stored Integer.
            Return _qty_EFTRefunds
        End Get
        Set(ByVal value As Integer)
            If Me._qty_EFTRefunds = Nothing AndAlso value = Nothing Then Exit Property
            ' Integer.MaxValue over Integer.MaxValue is silent through Equals. Integer.MinValue is
            ' not treated as empty.
            If Me._qty_EFTRefunds = Nothing OrElse value = Nothing OrElse Me._qty_EFTRefunds.Equals(value) = False Then
                Me._qty_EFTRefunds = value
                OnPropertyChanged("Qty_EFTRefunds")
                _items = Nothing
            End If
        End Set
    End Property

    Public Overridable Property Qty_MiscReductions() As Integer
        Get
            ' This returns the stored count.
            Return _qty_MiscReductions
        End Get
        Set(ByVal value As Integer)
            If Me._qty_MiscReductions = Nothing AndAlso value = Nothing Then Exit Property
            ' Trace: 0 over 9. The early exit fails because the field is 9. "value = Nothing" is
            ' True, so 0 is stored and notified.
            If Me._qty_MiscReductions = Nothing OrElse value = Nothing OrElse Me._qty_MiscReductions.Equals(value) = False Then
                Me._qty_MiscReductions = value
                OnPropertyChanged("Qty_MiscReductions")
                _items = Nothing
            End If
        End Set
    End Property

    Public Overridable Property Qty_DeletionsBefore() As Integer
        Get
            ' This returns the stored count.
            Return _qty_DeletionsBefore
        End Get
        Set(ByVal value As Integer)
            If Me._qty_DeletionsBefore = Nothing AndAlso value = Nothing Then Exit Property
            ' Qty_DeletionsBefore and Qty_DeletionsAfter are separate fields. Setting one never
            ' raises a notification for the other.
            If Me._qty_DeletionsBefore = Nothing OrElse value = Nothing OrElse Me._qty_DeletionsBefore.Equals(value) = False Then
                Me._qty_DeletionsBefore = value
                OnPropertyChanged("Qty_DeletionsBefore")
                _items = Nothing
            End If
        End Set
    End Property

    Public Overridable Property Qty_DeletionsAfter() As Integer
        Get
            ' This returns the stored count.
            Return _qty_DeletionsAfter
        End Get
        Set(ByVal value As Integer)
            If Me._qty_DeletionsAfter = Nothing AndAlso value = Nothing Then Exit Property
            ' Trace: 3 over 3 is silent through Equals. Setting 3 over 2 stores the new value,
            ' notifies "Qty_DeletionsAfter" and clears _items.
            If Me._qty_DeletionsAfter = Nothing OrElse value = Nothing OrElse Me._qty_DeletionsAfter.Equals(value) = False Then
                Me._qty_DeletionsAfter = value
                OnPropertyChanged("Qty_DeletionsAfter")
                _items = Nothing
            End If
        End Set
    End Property

    ''' <summary>
    ''' The same 0-as-empty rule applies. Setting 0 after a real count raises a change.
    ''' </summary>
    Public Overridable Property Qty_TransactionCount() As Integer
        Get
            ' This returns the stored count, with 0 meaning unset.
            Return _qty_TransactionCount
        End Get
        Set(ByVal value As Integer)
            If Me._qty_TransactionCount = Nothing AndAlso value = Nothing Then Exit Property
            ' The setter does not compare this count with Amt_TransactionCount. A count of 5
            ' beside an amount of 0.0 is accepted.
            If Me._qty_TransactionCount = Nothing OrElse value = Nothing OrElse Me._qty_TransactionCount.Equals(value) = False Then
                Me._qty_TransactionCount = value
                OnPropertyChanged("Qty_TransactionCount")
                _items = Nothing
            End If
        End Set
    End Property

    Public Overridable Property Amt_Refunds() As Double
        Get
            ' This returns the stored refund amount.
            Return _amt_Refunds
        End Get
        Set(ByVal value As Double)
            If Me._amt_Refunds = Nothing AndAlso value = Nothing Then Exit Property
            ' Trace: 25.0 over 0.0 is a change. Setting 25.0 again is silent. Qty_Refunds keeps
            ' whatever it held in both cases.
            If Me._amt_Refunds = Nothing OrElse value = Nothing OrElse Me._amt_Refunds.Equals(value) = False Then
                Me._amt_Refunds = value
                OnPropertyChanged("Amt_Refunds")
                _items = Nothing
            End If
        End Set
    End Property

    Public Overridable Property Amt_EFTRefunds() As Double
        Get
            ' This returns the stored Double.
            Return _amt_EFTRefunds
        End Get
        Set(ByVal value As Double)
            If Me._amt_EFTRefunds = Nothing AndAlso value = Nothing Then Exit Property
            ' A negative amount such as -12.0 is stored like any other value. No sign rule is
            ' applied to refund figures here.
            If Me._amt_EFTRefunds = Nothing OrElse value = Nothing OrElse Me._amt_EFTRefunds.Equals(value) = False Then
                Me._amt_EFTRefunds = value
                OnPropertyChanged("Amt_EFTRefunds")
                _items = Nothing
            End If
        End Set
    End Property

    Public Overridable Property Amt_MiscReductions() As Double
        Get
            ' This returns the stored amount.
            Return _amt_MiscReductions
        End Get
        Set(ByVal value As Double)
            If Me._amt_MiscReductions = Nothing AndAlso value = Nothing Then Exit Property
            ' Trace: 7.5 over 7.5 is silent. Setting 7.55 over 7.5 is a change, because Equals has
            ' no tolerance for small differences.
            If Me._amt_MiscReductions = Nothing OrElse value = Nothing OrElse Me._amt_MiscReductions.Equals(value) = False Then
                Me._amt_MiscReductions = value
                OnPropertyChanged("Amt_MiscReductions")
                _items = Nothing
            End If
        End Set
    End Property

    Public Overridable Property Amt_DeletionsBefore() As Double
        Get
            ' This returns the stored amount.
            Return _amt_DeletionsBefore
        End Get
        Set(ByVal value As Double)
            If Me._amt_DeletionsBefore = Nothing AndAlso value = Nothing Then Exit Property
            ' Setting this amount does not notify "Amt_DeletionsAfter" or either deletion count. A
            ' listener that tracks the pair has to watch each name.
            If Me._amt_DeletionsBefore = Nothing OrElse value = Nothing OrElse Me._amt_DeletionsBefore.Equals(value) = False Then
                Me._amt_DeletionsBefore = value
                OnPropertyChanged("Amt_DeletionsBefore")
                _items = Nothing
            End If
        End Set
    End Property

    Public Overridable Property Amt_DeletionsAfter() As Double
        Get
            ' This returns the stored amount.
            Return _amt_DeletionsAfter
        End Get
        Set(ByVal value As Double)
            If Me._amt_DeletionsAfter = Nothing AndAlso value = Nothing Then Exit Property
            ' Trace: 0.0 over 40.0. "value = Nothing" is True, so 0.0 is stored and notified,
            ' making the amount empty again.
            If Me._amt_DeletionsAfter = Nothing OrElse value = Nothing OrElse Me._amt_DeletionsAfter.Equals(value) = False Then
                Me._amt_DeletionsAfter = value
                OnPropertyChanged("Amt_DeletionsAfter")
                _items = Nothing
            End If
        End Set
    End Property

    ''' <summary>
    ''' Amt_TransactionCount is a Double while Qty_TransactionCount is an Integer. Zero is the empty
    ''' state for both.
    ''' </summary>
    Public Overridable Property Amt_TransactionCount() As Double
        Get
            ' This returns the stored Double.
            Return _amt_TransactionCount
        End Get
        Set(ByVal value As Double)
            If Me._amt_TransactionCount = Nothing AndAlso value = Nothing Then Exit Property
            ' Setting 3 to this Double property widens it to 3.0. Setting 3.0 again is silent
            ' through Equals.
            If Me._amt_TransactionCount = Nothing OrElse value = Nothing OrElse Me._amt_TransactionCount.Equals(value) = False Then
                Me._amt_TransactionCount = value
                OnPropertyChanged("Amt_TransactionCount")
                _items = Nothing
            End If
        End Set
    End Property

    Public Overridable Property CashierName() As String
        Get
            ' This returns Nothing until a name is set.
            Return _cashierName
        End Get
        Set(ByVal value As String)
            If Me._cashierName Is Nothing AndAlso value Is Nothing Then Exit Property
            ' Setting CashierName does not touch OperatorName, OperatorID or ManagerID. Each
            ' setter notifies only its own name.
            If Me._cashierName Is Nothing OrElse value Is Nothing OrElse Me._cashierName.Equals(value) = False Then
                Me._cashierName = value
                OnPropertyChanged("CashierName")
                _items = Nothing
            End If
        End Set
    End Property

    ''' <summary>
    ''' FDollar200 through FCent1 use the same pattern. No setter here links them to Dollar200
    ''' through Cent1.
    ''' </summary>
    Public Overridable Property FDollar200() As Double
        Get
            ' This returns the stored Double, or 0.0.
            Return _fDollar200
        End Get
        Set(ByVal value As Double)
            If Me._fDollar200 = Nothing AndAlso value = Nothing Then Exit Property
            ' Trace: 1.0 over 0.0. The early exit fails, "field = Nothing" is True, and 1.0 is
            ' stored. Dollar200 keeps whatever it held.
            If Me._fDollar200 = Nothing OrElse value = Nothing OrElse Me._fDollar200.Equals(value) = False Then
                Me._fDollar200 = value
                OnPropertyChanged("FDollar200")
                _items = Nothing
            End If
        End Set
    End Property

    Public Overridable Property FDollar100() As Double
        Get
            ' This returns the stored value.
            Return _fDollar100
        End Get
        Set(ByVal value As Double)
            If Me._fDollar100 = Nothing AndAlso value = Nothing Then Exit Property
            ' Setting FDollar100 leaves CashFloat as it was. The only notification raised carries
            ' the name "FDollar100".
            If Me._fDollar100 = Nothing OrElse value = Nothing OrElse Me._fDollar100.Equals(value) = False Then
                Me._fDollar100 = value
                OnPropertyChanged("FDollar100")
                _items = Nothing
            End If
        End Set
    End Property

    Public Overridable Property FDollar50() As Double
        Get
            ' This returns the stored Double.
            Return _fDollar50
        End Get
        Set(ByVal value As Double)
            If Me._fDollar50 = Nothing AndAlso value = Nothing Then Exit Property
            ' Trace: 2.0 over 2.0 is silent. Setting 2.0 over 3.0 stores 2.0 and clears _items.
            If Me._fDollar50 = Nothing OrElse value = Nothing OrElse Me._fDollar50.Equals(value) = False Then
                Me._fDollar50 = value
                OnPropertyChanged("FDollar50")
                _items = Nothing
            End If
        End Set
    End Property

    Public Overridable Property FDollar20() As Double
        Get
            ' This returns the stored Double.
            Return _fDollar20
        End Get
        Set(ByVal value As Double)
            If Me._fDollar20 = Nothing AndAlso value = Nothing Then Exit Property
            ' If code run from OnPropertyChanged sets FDollar20 again, that nested call finishes
            ' first. The clearing of _items below then runs once more, and the field ends with the
            ' nested value.
            If Me._fDollar20 = Nothing OrElse value = Nothing OrElse Me._fDollar20.Equals(value) = False Then
                Me._fDollar20 = value
                OnPropertyChanged("FDollar20")
                _items = Nothing
            End If
        End Set
    End Property

    Public Overridable Property FDollar10() As Double
        Get
            ' This returns the stored value.
            Return _fDollar10
        End Get
        Set(ByVal value As Double)
            If Me._fDollar10 = Nothing AndAlso value = Nothing Then Exit Property
            ' Setting 0 over 0 here is silent, so resetting an already empty float denomination
            ' raises nothing.
            If Me._fDollar10 = Nothing OrElse value = Nothing OrElse Me._fDollar10.Equals(value) = False Then
                Me._fDollar10 = value
                OnPropertyChanged("FDollar10")
                _items = Nothing
            End If
        End Set
    End Property

    Public Overridable Property FDollar5() As Double
        Get
            ' This returns the stored Double.
            Return _fDollar5
        End Get
        Set(ByVal value As Double)
            If Me._fDollar5 = Nothing AndAlso value = Nothing Then Exit Property
            ' Trace: -0.0 over 0.0. Both sides match Nothing, so the early exit above returns and
            ' the field keeps 0.0.
            If Me._fDollar5 = Nothing OrElse value = Nothing OrElse Me._fDollar5.Equals(value) = False Then
                Me._fDollar5 = value
                OnPropertyChanged("FDollar5")
                _items = Nothing
            End If
        End Set
    End Property

    Public Overridable Property FDollar2() As Double
        Get
            ' This returns the stored Double.
            Return _fDollar2
        End Get
        Set(ByVal value As Double)
            If Me._fDollar2 = Nothing AndAlso value = Nothing Then Exit Property
            ' Trace: NaN over 4.0. Neither default test holds and Equals returns False, so NaN is
            ' stored and notified.
            If Me._fDollar2 = Nothing OrElse value = Nothing OrElse Me._fDollar2.Equals(value) = False Then
                Me._fDollar2 = value
                OnPropertyChanged("FDollar2")
                _items = Nothing
            End If
        End Set
    End Property

    Public Overridable Property FDollar1() As Double
        Get
            ' This returns the stored value, or 0.0.
            Return _fDollar1
        End Get
        Set(ByVal value As Double)
            If Me._fDollar1 = Nothing AndAlso value = Nothing Then Exit Property
            ' Setting 1.0 over 1.0 is silent. This holds even when the two 1.0 values come from
            ' different expressions, because the resulting Doubles are equal.
            If Me._fDollar1 = Nothing OrElse value = Nothing OrElse Me._fDollar1.Equals(value) = False Then
                Me._fDollar1 = value
                OnPropertyChanged("FDollar1")
                _items = Nothing
            End If
        End Set
    End Property

    Public Overridable Property FCent50() As Double
        Get
            ' This returns the stored Double.
            Return _fCent50
        End Get
        Set(ByVal value As Double)
            If Me._fCent50 = Nothing AndAlso value = Nothing Then Exit Property
            ' Trace: 0.5 over 0.0 is a change. Setting 0.0 back over 0.5 is also a change, through
            ' "value = Nothing".
            If Me._fCent50 = Nothing OrElse value = Nothing OrElse Me._fCent50.Equals(value) = False Then
                Me._fCent50 = value
                OnPropertyChanged("FCent50")
                _items = Nothing
            End If
        End Set
    End Property

    Public Overridable Property FCent25() As Double
        Get
            ' This returns the stored Double.
            Return _fCent25
        End Get
        Set(ByVal value As Double)
            If Me._fCent25 = Nothing AndAlso value = Nothing Then Exit Property
            ' Only "FCent25" is notified. Cent25 and CashFloat raise nothing when this value
            ' changes.
            If Me._fCent25 = Nothing OrElse value = Nothing OrElse Me._fCent25.Equals(value) = False Then
                Me._fCent25 = value
                OnPropertyChanged("FCent25")
                _items = Nothing
            End If
        End Set
    End Property

    Public Overridable Property FCent20() As Double
        Get
            ' This returns the stored Double.
            Return _fCent20
        End Get
        Set(ByVal value As Double)
            If Me._fCent20 = Nothing AndAlso value = Nothing Then Exit Property
            ' Trace: 0.2 over 0.2 is silent. Setting 0.2 over 0.19999999999999998 is a change,
            ' because the two Doubles differ by one unit in the last place.
            If Me._fCent20 = Nothing OrElse value = Nothing OrElse Me._fCent20.Equals(value) = False Then
                Me._fCent20 = value
                OnPropertyChanged("FCent20")
                _items = Nothing
            End If
        End Set
    End Property

    Public Overridable Property FCent10() As Double
        Get
            ' This returns the stored value.
            Return _fCent10
        End Get
        Set(ByVal value As Double)
            If Me._fCent10 = Nothing AndAlso value = Nothing Then Exit Property
            ' Any real change also clears _items. Adjusting a float denomination from 3.0 to 4.0
            ' therefore drops whatever _items held.
            If Me._fCent10 = Nothing OrElse value = Nothing OrElse Me._fCent10.Equals(value) = False Then
                Me._fCent10 = value
                OnPropertyChanged("FCent10")
                _items = Nothing
            End If
        End Set
    End Property

    Public Overridable Property FCent5() As Double
        Get
            ' This returns the stored Double.
            Return _fCent5
        End Get
        Set(ByVal value As Double)
            If Me._fCent5 = Nothing AndAlso value = Nothing Then Exit Property
            ' Trace: 6.0 over 0.0. The first OrElse operand ("field = Nothing") is True, so Equals
            ' is not called and 6.0 is stored.
            If Me._fCent5 = Nothing OrElse value = Nothing OrElse Me._fCent5.Equals(value) = False Then
                Me._fCent5 = value
                OnPropertyChanged("FCent5")
                _items = Nothing
            End If
        End Set
    End Property

    Public Overridable Property FCent2() As Double
        Get
            ' This returns the stored value, or 0.0.
            Return _fCent2
        End Get
        Set(ByVal value As Double)
            If Me._fCent2 = Nothing AndAlso value = Nothing Then Exit Property
            ' Setting FCent2 from any non-zero value to 0.0 stores 0.0 and notifies. Setting 0.0
            ' again after that exits early.
            If Me._fCent2 = Nothing OrElse value = Nothing OrElse Me._fCent2.Equals(value) = False Then
                Me._fCent2 = value
                OnPropertyChanged("FCent2")
                _items = Nothing
            End If
        End Set
    End Property

    Public Overridable Property FCent1() As Double
        Get
            ' This returns the stored Double.
            Return _fCent1
        End Get
        Set(ByVal value As Double)
            If Me._fCent1 = Nothing AndAlso value = Nothing Then Exit Property
            ' Trace: 1.0 over 1.0 is silent. Setting 2.0 over 1.0 notifies "FCent1" only.
            If Me._fCent1 = Nothing OrElse value = Nothing OrElse Me._fCent1.Equals(value) = False Then
                Me._fCent1 = value
                OnPropertyChanged("FCent1")
                _items = Nothing
            End If
        End Set
    End Property

    Public Overridable Property Comments2() As String
        Get
            ' This returns Nothing until a second comment is set.
            Return _comments2
        End Get
        Set(ByVal value As String)
            If Me._comments2 Is Nothing AndAlso value Is Nothing Then Exit Property
            ' Trace: "" over Nothing. The early exit fails because value is not Nothing, "field Is
            ' Nothing" is True, and "" is stored with a notification for "Comments2" only.
            If Me._comments2 Is Nothing OrElse value Is Nothing OrElse Me._comments2.Equals(value) = False Then
                Me._comments2 = value
                OnPropertyChanged("Comments2")
                _items = Nothing
            End If
        End Set
    End Property

    ''' <summary>
    ''' Every Long property follows the same rule as the Integer ones, so an ID of 0 cannot be told
    ''' apart from an unset one. OperatorID and OperatorName are set independently.
    ''' </summary>
    Public Overridable Property OperatorID() As Long
        Get
            ' This returns 0 until an ID is assigned.
            Return _operatorID
        End Get
        Set(ByVal value As Long)
            If Me._operatorID = Nothing AndAlso value = Nothing Then Exit Property
            ' Trace: 4294967296 over 0. The value fits a Long, "field = Nothing" is True, and it
            ' is stored. Setting the same Long again is silent through Equals.
            If Me._operatorID = Nothing OrElse value = Nothing OrElse Me._operatorID.Equals(value) = False Then
                Me._operatorID = value
                OnPropertyChanged("OperatorID")
                _items = Nothing
            End If
        End Set
    End Property

    ''' <summary>
    ''' ManagerID is not tied to AuthorisedBy by this setter. Each one notifies only its own name.
    ''' </summary>
    Public Overridable Property ManagerID() As Long
        Get
            ' This returns the stored Long, or 0 when unset.
            Return _managerID
        End Get
        Set(ByVal value As Long)
            If Me._managerID = Nothing AndAlso value = Nothing Then Exit Property
            ' A negative ID such as -1 is not treated as empty, because only 0 matches Nothing.
            ' Setting -1 over 0 is a change.
            If Me._managerID = Nothing OrElse value = Nothing OrElse Me._managerID.Equals(value) = False Then
                Me._managerID = value
                OnPropertyChanged("ManagerID")
                _items = Nothing
            End If
        End Set
    End Property

    ''' <summary>
    ''' CreditCard is separate from CardVisa, CardMaster, CardAMEX and CardDiners. No setter here
    ''' sums those four into it.
    ''' </summary>
    Public Overridable Property CreditCard() As Double
        Get
            ' This returns the stored CreditCard figure.
            Return _creditCard
        End Get
        Set(ByVal value As Double)
            If Me._creditCard = Nothing AndAlso value = Nothing Then Exit Property
            ' Trace: setting CardVisa to 50.0 leaves this field as it was. Setting CreditCard to
            ' 50.0 afterwards is a separate change with its own notification.
            If Me._creditCard = Nothing OrElse value = Nothing OrElse Me._creditCard.Equals(value) = False Then
                Me._creditCard = value
                OnPropertyChanged("CreditCard")
                _items = Nothing
            End If
        End Set
    End Property

    ''' <summary>
    ''' TotalOver and CashOver are stored independently. Setting one does not recalculate the other.
    ''' </summary>
    Public Overridable Property TotalOver() As Double
        Get
            ' This returns the stored Double.
            Return _totalOver
        End Get
        Set(ByVal value As Double)
            If Me._totalOver = Nothing AndAlso value = Nothing Then Exit Property
            ' Trace: 1.0 over 0.0 is a change for "TotalOver" only. CashOver keeps its value and
            ' raises nothing.
            If Me._totalOver = Nothing OrElse value = Nothing OrElse Me._totalOver.Equals(value) = False Then
                Me._totalOver = value
                OnPropertyChanged("TotalOver")
                _items = Nothing
            End If
        End Set
    End Property

    Public Overridable Property Qty_Promo() As Integer
        Get
            ' This returns the stored count, or 0.
            Return _qty_Promo
        End Get
        Set(ByVal value As Integer)
            If Me._qty_Promo = Nothing AndAlso value = Nothing Then Exit Property
            ' Trace: 2 over 2 is silent through Equals. Setting 0 over 2 is a change, through
            ' "value = Nothing".
            If Me._qty_Promo = Nothing OrElse value = Nothing OrElse Me._qty_Promo.Equals(value) = False Then
                Me._qty_Promo = value
                OnPropertyChanged("Qty_Promo")
                _items = Nothing
            End If
        End Set
    End Property

    Public Overridable Property Qty_Vouchers() As Integer
        Get
            ' This returns the stored count.
            Return _qty_Vouchers
        End Get
        Set(ByVal value As Integer)
            If Me._qty_Vouchers = Nothing AndAlso value = Nothing Then Exit Property
            ' The count is not checked against the Vouchers amount. Any Integer, including
            ' negatives, is stored.
            If Me._qty_Vouchers = Nothing OrElse value = Nothing OrElse Me._qty_Vouchers.Equals(value) = False Then
                Me._qty_Vouchers = value
                OnPropertyChanged("Qty_Vouchers")
                _items = Nothing
            End If
        End Set
    End Property

    Public Overridable Property Qty_OverRing() As Integer
        Get
            ' This returns the stored count.
            Return _qty_OverRing
        End Get
        Set(ByVal value As Integer)
            If Me._qty_OverRing = Nothing AndAlso value = Nothing Then Exit Property
            ' Trace: 1 over 0. "field = Nothing" is True, so 1 is stored and "Qty_OverRing" is
            ' notified. Overing keeps its value.
            If Me._qty_OverRing = Nothing OrElse value = Nothing OrElse Me._qty_OverRing.Equals(value) = False Then
                Me._qty_OverRing = value
                OnPropertyChanged("Qty_OverRing")
                _items = Nothing
            End If
        End Set
    End Property

    ''' <summary>
    ''' Banked is stored as given. It is not derived here from CashDeposit or CashInDrawer.
    ''' </summary>
    Public Overridable Property Banked() As Double
        Get
            ' This returns the stored Double.
            Return _banked
        End Get
        Set(ByVal value As Double)
            If Me._banked = Nothing AndAlso value = Nothing Then Exit Property
            ' Trace: 300.0 over 300.0 is silent. Setting 299.99 over 300.0 is a change, whatever
            ' CashDeposit or CashInDrawer hold.
            If Me._banked = Nothing OrElse value = Nothing OrElse Me._banked.Equals(value) = False Then
                Me._banked = value
                OnPropertyChanged("Banked")
                _items = Nothing
            End If
        End Set
    End Property

    Public Overridable Property Qty_Skims() As Integer
        Get
            ' This returns the stored count.
            Return _qty_Skims
        End Get
        Set(ByVal value As Integer)
            If Me._qty_Skims = Nothing AndAlso value = Nothing Then Exit Property
            ' Qty_Skims and Amt_Skims are set independently. A count of 2 beside an amount of 0.0
            ' is accepted without any notification for Amt_Skims.
            If Me._qty_Skims = Nothing OrElse value = Nothing OrElse Me._qty_Skims.Equals(value) = False Then
                Me._qty_Skims = value
                OnPropertyChanged("Qty_Skims")
                _items = Nothing
            End If
        End Set
    End Property

    Public Overridable Property Amt_Skims() As Double
        Get
            ' This returns the stored amount.
            Return _amt_Skims
        End Get
        Set(ByVal value As Double)
            If Me._amt_Skims = Nothing AndAlso value = Nothing Then Exit Property
            ' Trace: 100.0 over 0.0 is a change. Setting 0.0 back is also a change. Setting 0.0
            ' once more is silent.
            If Me._amt_Skims = Nothing OrElse value = Nothing OrElse Me._amt_Skims.Equals(value) = False Then
                Me._amt_Skims = value
                OnPropertyChanged("Amt_Skims")
                _items = Nothing
            End If
        End Set
    End Property

    ''' <summary>
    ''' GSTAmount and NetSales are both stored as given. Neither setter derives its value from
    ''' RegisterSales or from the other.
    ''' </summary>
    Public Overridable Property GSTAmount() As Double
        Get
            ' This returns the stored Double.
            Return _gSTAmount
        End Get
        Set(ByVal value As Double)
            If Me._gSTAmount = Nothing AndAlso value = Nothing Then Exit Property
            ' Changing RegisterSales or NetSales leaves GSTAmount as it was. Only a direct set of
            ' GSTAmount raises "GSTAmount".
            If Me._gSTAmount = Nothing OrElse value = Nothing OrElse Me._gSTAmount.Equals(value) = False Then
                Me._gSTAmount = value
                OnPropertyChanged("GSTAmount")
                _items = Nothing
            End If
        End Set
    End Property

    Public Overridable Property NetSales() As Double
        Get
            ' This returns the stored Double.
            Return _netSales
        End Get
        Set(ByVal value As Double)
            If Me._netSales = Nothing AndAlso value = Nothing Then Exit Property
            ' Trace: a value computed as 110.0 / 1.1 may not equal a literal 100.0. Equals then
            ' returns False, and the setter stores and notifies.
            If Me._netSales = Nothing OrElse value = Nothing OrElse Me._netSales.Equals(value) = False Then
                Me._netSales = value
                OnPropertyChanged("NetSales")
                _items = Nothing
            End If
        End Set
    End Property

    ''' <summary>
    ''' CashInDrawer is not computed from the denomination properties here. A change to those leaves
    ''' it as it was.
    ''' </summary>
    Public Overridable Property CashInDrawer() As Double
        Get
            ' This returns the stored Double.
            Return _cashInDrawer
        End Get
        Set(ByVal value As Double)
            If Me._cashInDrawer = Nothing AndAlso value = Nothing Then Exit Property
            ' Trace: 250.0 over 250.0 is silent. Setting 250.05 over 250.0 is a change that
            ' notifies "CashInDrawer" only.
            If Me._cashInDrawer = Nothing OrElse value = Nothing OrElse Me._cashInDrawer.Equals(value) = False Then
                Me._cashInDrawer = value
                OnPropertyChanged("CashInDrawer")
                _items = Nothing
            End If
        End Set
    End Property

    ''' <summary>
    ''' Every setter clears _items, including text fields such as Weather. As a result, _items never
    ''' survives a change to any property of this record.
    ''' </summary>
    Public Overridable Property Weather() As String
        Get
            ' This returns Nothing until a value is set.
            Return _weather
        End Get
        Set(ByVal value As String)
            If Me._weather Is Nothing AndAlso value Is Nothing Then Exit Property
            ' Trace: "Rain" over "rain". The comparison is ordinal and case-sensitive, so Equals
            ' returns False and the new text is stored.
            If Me._weather Is Nothing OrElse value Is Nothing OrElse Me._weather.Equals(value) = False Then
                Me._weather = value
                OnPropertyChanged("Weather")
                _items = Nothing
            End If
        End Set
    End Property

    Public Overridable Property SpecialEvent() As String
        Get
            ' This returns the stored text, or Nothing.
            Return _specialEvent
        End Get
        Set(ByVal value As String)
            If Me._specialEvent Is Nothing AndAlso value Is Nothing Then Exit Property
            ' Trace: Nothing over "Sale". The early exit fails because the field is not Nothing.
            ' "value Is Nothing" is True, so Nothing is stored and notified.
            If Me._specialEvent Is Nothing OrElse value Is Nothing OrElse Me._specialEvent.Equals(value) = False Then
                Me._specialEvent = value
                OnPropertyChanged("SpecialEvent")
                _items = Nothing
            End If
        End Set
    End Property

    ''' <summary>
    ''' CardVisa, CardMaster, CardAMEX and CardDiners each notify only their own name, with exact
    ''' Double comparison. Recomputed amounts that differ in the last bit still raise a change.
    ''' </summary>
    Public Overridable Property CardVisa() As Double
        Get
            ' This returns the stored Double.
            Return _cardVisa
        End Get
        Set(ByVal value As Double)
            If Me._cardVisa = Nothing AndAlso value = Nothing Then Exit Property
            ' Trace: 20.0 over 0.0 is a change for "CardVisa" only. CreditCard keeps whatever it
            ' held.
            If Me._cardVisa = Nothing OrElse value = Nothing OrElse Me._cardVisa.Equals(value) = False Then
                Me._cardVisa = value
                OnPropertyChanged("CardVisa")
                _items = Nothing
            End If
        End Set
    End Property

    Public Overridable Property CardMaster() As Double
        Get
            ' This returns the stored value.
            Return _cardMaster
        End Get
        Set(ByVal value As Double)
            If Me._cardMaster = Nothing AndAlso value = Nothing Then Exit Property
            ' Setting CardMaster to the same Double it already holds is silent. Setting any other
            ' Double, including -0.0 over a non-zero value, stores and notifies.
            If Me._cardMaster = Nothing OrElse value = Nothing OrElse Me._cardMaster.Equals(value) = False Then
                Me._cardMaster = value
                OnPropertyChanged("CardMaster")
                _items = Nothing
            End If
        End Set
    End Property

    Public Overridable Property CardAMEX() As Double
        Get
            ' This returns the stored Double.
            Return _cardAMEX
        End Get
        Set(ByVal value As Double)
            If Me._cardAMEX = Nothing AndAlso value = Nothing Then Exit Property
            ' Trace: NaN over NaN. The early exit fails because NaN = 0 is False. Neither default
            ' test holds, and Double.Equals returns True, so nothing is stored.
            If Me._cardAMEX = Nothing OrElse value = Nothing OrElse Me._cardAMEX.Equals(value) = False Then
                Me._cardAMEX = value
                OnPropertyChanged("CardAMEX")
                _items = Nothing
            End If
        End Set
    End Property

    Public Overridable Property CardDiners() As Double
        Get
            ' This returns the stored Double, or 0.0 when unset.
            Return _cardDiners
        End Get
        Set(ByVal value As Double)
            If Me._cardDiners = Nothing AndAlso value = Nothing Then Exit Property
            ' Trace: 0.0 over 15.0. The field is not 0, so the early exit fails. "value = Nothing"
            ' is True, so 0.0 is stored, "CardDiners" is notified and _items is cleared.
            If Me._cardDiners = Nothing OrElse value = Nothing OrElse Me._cardDiners.Equals(value) = False Then
                Me._cardDiners = value
                OnPropertyChanged("CardDiners")
                _items = Nothing
            End If
        End Set
    End Property

#End Region

End Class
