' Computes labour pay from shifts and breaks over a pay range, adds leave, adjusts and validates
' shifts and absences, and prices single shifts. The ruleset, absence reasons and employee jobs
' are held as properties on the analyser rather than passed to each call. An ILabourRuleset
' exposes its analyser, and the analyser holds a ruleset, so each can reach the other.
Imports RENVATEC.Utilities

Namespace Labour

    ''' -----------------------------------------------------------------------------
    ''' <summary>
    ''' Non re-entrant class, used to process a pay range in sequence
    ''' </summary>
    ''' <remarks> 
    ''' NonReentrant
    ''' NotThreadSafe    
    ''' </remarks>
    ''' -----------------------------------------------------------------------------
    Public Interface ILabourAnalyser

        ''' <summary>
        ''' Has no return value, so pay results can reach the caller only through rangeToFill, the
        ''' other arguments or the analyser's state.
        ''' </summary>
        Sub CalculateLabourPay(ByVal payRange As DateRange, _
         ByVal rangeToFill As LabourPayCollection, ByVal shiftsAndBreaks As AttendShiftList)

        Sub CalculateLeave(ByVal rangeToFill As LabourPayCollection, ByVal leave As EmployeeAbsenceList)

        Sub PreProcessShifts(ByVal shifts As AttendShiftList)
        Sub AdjustShift(ByVal shift As AttendShift)

        Sub ValidateAbsence(ByVal employeeAbsence As EmployeeAbsence)

        Property Ruleset() As Brinofen.BusinessObjects.BaseSystem.Rules.LabourRulesetBase

        Property AbsenceReasons() As AbsenceReasonCollection

        Property EmployeeJobs() As EmployeeJobInfoList

        ''' <summary>
        ''' Prices one shift, taking the pays already computed as processedLabourPays.
        ''' </summary>
        Function ShiftCost(ByVal shift As AttendShift, _
            ByVal processedLabourPays As LabourPayCollection) As Double

        Function GetPayRate(ByVal shift As AttendShift) As Decimal

    End Interface
End Namespace
