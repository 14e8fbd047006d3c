' Holds an employee's attendance as a pair of lists, shifts and breaks, and finds the current
' break by first finding the active shift and then looking up that shift's break. The same pair is
' also exposed as a name-keyed Items dictionary that is built on demand, and its keys match the
' ones the dictionary constructor reads. Each setter discards that dictionary, so it is rebuilt
' from the current values.
Imports System.Xml.Serialization
Imports Brinofen.BusinessObjects.Personnel

Namespace Labour
    <Serializable()> _
    Public Class EmployeeAttendance
        Inherits MxBusinessObject

        ''' <summary>
        ''' Returns Nothing when either list is missing or when no shift is active, and asks the
        ''' break list only about the shift that Shifts reports as active.
        ''' </summary>
        Public Function FindActiveBreak() As AttendShiftBreak
            If Shifts Is Nothing OrElse Breaks Is Nothing Then
                Return Nothing
            End If

            Dim activeShift As AttendShift
            activeShift = Shifts.FindActiveShift()
            If activeShift IsNot Nothing Then
                Return Breaks.FindActiveBreak(activeShift)
            End If

            Return Nothing
        End Function

#Region " Constructors "
        Public Sub New()
        End Sub

        Public Sub New(ByVal shifts As AttendShiftList, ByVal breaks As AttendShiftBreakList)
            _shifts = shifts
            _breaks = breaks
        End Sub

        ''' <summary>
        ''' Reads the same "Shifts" and "Breaks" keys that Items produces, passing Nothing as the
        ''' fallback for each.
        ''' </summary>
        Public Sub New(ByVal dictionary As System.Collections.IDictionary)
            _shifts = RENVATEC.Utilities.MxDataUtility.TryGetValueFromDictionary(dictionary, "Shifts", CType(Nothing, AttendShiftList))
            _breaks = RENVATEC.Utilities.MxDataUtility.TryGetValueFromDictionary(dictionary, "Breaks", CType(Nothing, AttendShiftBreakList))
        End Sub

        Public Sub New(ByVal source As EmployeeAttendance)
            Shifts = source.Shifts
            Breaks = source.Breaks
        End Sub
#End Region

#Region " Items Dictionary "
        Private _items As Dictionary(Of String, Object)

        <XmlIgnore()> _
        Public Overrides ReadOnly Property Items() As System.Collections.Generic.Dictionary(Of String, Object)
            Get
                ' Built on the first read and then cached; the Shifts and Breaks setters reset
                ' _items, so a later read reflects new assignments.
                If _items Is Nothing Then
                    _items = New Dictionary(Of String, Object)()
                    _items.Add("Shifts", _shifts)
                    _items.Add("Breaks", _breaks)
                End If
                Return _items
            End Get
        End Property
#End Region

#Region " Properties "
        Private _shifts As AttendShiftList
        Public Property Shifts() As AttendShiftList
            Get
                Return _shifts
            End Get
            Set(ByVal value As AttendShiftList)
                _shifts = value
                _items = Nothing
            End Set
        End Property

        Private _breaks As AttendShiftBreakList
        Public Property Breaks() As AttendShiftBreakList
            Get
                Return _breaks
            End Get
            Set(ByVal value As AttendShiftBreakList)
                _breaks = value
                _items = Nothing
            End Set
        End Property
#End Region

#Region " Static - Empty "
        Private Shared _empty As EmployeeAttendance
        ''' <summary>
        ''' Created once and shared. Both lists are Nothing, so FindActiveBreak on it returns
        ''' Nothing, and any setter call on it changes the instance that every caller of Empty
        ''' receives.
        ''' </summary>
        Public Shared ReadOnly Property Empty() As EmployeeAttendance
            Get
                If _empty Is Nothing Then
                    _empty = New EmployeeAttendance()
                    With _empty
                        .Shifts = Nothing
                        .Breaks = Nothing
                    End With
                End If

                Return _empty
            End Get
        End Property
#End Region

    End Class
End Namespace
