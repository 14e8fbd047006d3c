' Gives an action item a date pattern and overridable type defaults, and uses the pattern either
' to test one date or to find the first matching day in a look-ahead window after a given date.
Imports Brinofen.Common.Action

Partial Public Class ActionItem
    Inherits Brinofen.Common.Domain.EntityBase

    Private _pattern As DatePattern
    Public Property Pattern As DatePattern
        Get
            Return _pattern
        End Get
        Set(value As DatePattern)
            _pattern = value
        End Set
    End Property
    ''' <summary>
    ''' The base class returns empty strings, ActionType.None and an offset of 1; subclasses may
    ''' override these defaults.
    ''' </summary>
    Public Overridable ReadOnly Property ActionItemControlType As String
        Get
            Return String.Empty
        End Get
    End Property

    Public Overridable ReadOnly Property ActionItemProcessorType As String
        Get
            Return String.Empty
        End Get
    End Property

    Public Overridable ReadOnly Property ActionItemFilterControlType As String
        Get
            Return String.Empty
        End Get
    End Property
    Public Overridable ReadOnly Property TypeToDerive As ActionType
        Get
            Return ActionType.None
        End Get
    End Property
    Public Overridable ReadOnly Property DerivedItemOffset As Integer
        Get
            Return 1
        End Get
    End Property

    Public Function MatchesDate(testDate As Date) As Boolean
        ' Pattern must be assigned first, since calling through Nothing throws.
        Return Pattern.MatchesDate(testDate)
    End Function

    Public Function FindActualDate(testDate As Date) As Date?
        ' The search starts the day after testDate, so testDate itself is never returned. For
        ' example, with OrderPriorDaysToShow = 3 from Jan 1, it checks Jan 2–4 and returns the
        ' first match, or Nothing if none match. A value of zero or less checks no days.
        Dim iDate As Date = testDate.AddDays(1)
        While iDate <= testDate.AddDays(Me.OrderPriorDaysToShow)
            If Pattern.MatchesDate(iDate) Then
                Return iDate
            End If
            iDate = iDate.AddDays(1)
        End While
        Return Nothing
    End Function

    Public Overridable ReadOnly Property Icon As String
        Get
            ' Takes the first character of ActionTypeID's string form; an empty string makes
            ' Substring throw.
            Return ActionTypeID.ToString.Substring(0, 1)
        End Get
    End Property

End Class
