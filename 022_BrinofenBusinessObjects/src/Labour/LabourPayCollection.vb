' Holds LabourPay items keyed by each item's Key, so a key can be stored only once, and the
' inherited Add throws on a duplicate. Items come from a data reader, from copies, or are
' generated per trading day and job over a pay window. Merging methods either skip or combine
' items whose key is already present. Queries and totals walk the items in insertion order and
' combine what each LabourPay reports.
Imports System.Collections.ObjectModel
Imports System.Data
Imports RENVATEC.Utilities
Imports Brinofen.BusinessObjects.Rules
Imports Brinofen.Configuration
Imports Brinofen.BusinessObjects.Rates

Namespace Labour

    <Serializable()> _
    Public Class LabourPayCollection

        Inherits KeyedCollection(Of String, LabourPay)

#Region " Constructors "

        Public Sub New()

            'nothing to do
        End Sub

        ''' <summary>
        ''' KeyedCollection reads this key when the item is added, and it does not track later
        ''' changes to an item's Key.
        ''' </summary>
        Protected Overrides Function GetKeyForItem(ByVal item As LabourPay) As String
            Return item.Key
        End Function

        Public Sub New(ByVal reader As IDataReader)
            Me.New(reader, True)
        End Sub

        ''' <summary>
        ''' One LabourPay is built per row until Read returns False, and a repeated key among the
        ''' rows makes Add throw.
        ''' </summary>
        Public Sub New(ByVal reader As IDataReader, ByVal closeAfterRead As Boolean)
            'populate the collection from reader, calls the single item constructor until reader return false.
            Do While reader.Read
                Me.Add(New LabourPay(reader, False))
            Loop

            ' The reader is closed only when it is still open and the caller asked for it. The
            ' one-argument constructor passes True.
            If Not reader.IsClosed Then
                If closeAfterRead Then reader.Close()
            End If

        End Sub
#End Region

#Region " Methods "

        Public Function CreateReader() As MxBusinessObjectDataReader(Of LabourPay)

            Return New MxBusinessObjectDataReader(Of LabourPay)(Me, LabourPay.ReaderPropertyInformation)

        End Function

        ''' <summary>
        ''' Unlike Add, this skips any item whose key is already present, so the first item stored
        ''' under a key stays.
        ''' </summary>
        Public Sub AddRange(ByVal rangeToAdd As IList(Of LabourPay))
            For Each pay As LabourPay In rangeToAdd
                If Not Me.Contains(pay.Key) Then
                    Me.Add(pay)
                End If
            Next

        End Sub

        ''' <summary>
        ''' Works like a dictionary TryGetValue but returns no flag. A missing key yields
        ''' defaultValue, which is Nothing unless one is given.
        ''' </summary>
        Public Sub TryGetValue(ByVal key As String, ByRef value As LabourPay, Optional ByVal defaultValue As LabourPay = Nothing)
            If Me.Contains(key) Then
                value = Item(key)
            Else
                value = defaultValue
            End If
        End Sub

        Public Sub ChangeItem(ByVal index As Integer, ByVal item As LabourPay)

            ' Set the item
            Me.SetItem(index, item)

        End Sub

        ''' <summary>
        ''' The index comes from the item's equality in the underlying list. If no match is found,
        ''' IndexOf gives -1 and SetItem throws ArgumentOutOfRangeException.
        ''' </summary>
        Public Sub ChangeItem(ByVal item As LabourPay)

            ' Get the index
            Dim index As Integer = Me.Items.IndexOf(item)

            ' Set the item
            Me.SetItem(index, item)

        End Sub

        ''' <summary>
        ''' Each item is rebuilt through LabourPay's copy constructor, so replacing items in the
        ''' copy leaves this collection's entries untouched.
        ''' </summary>
        Public Function Copy() As LabourPayCollection

            ' Declare a new collection
            Dim copyCollection As New LabourPayCollection()

            ' Copy each LabourPay in this collection to the other
            For Each pay As LabourPay In Me
                copyCollection.Add(New LabourPay(pay))
            Next

            Return copyCollection

        End Function

        ''' <summary>
        ''' For a key already present, the incoming allocations are appended to the stored item and
        ''' the incoming item is not kept. Otherwise the incoming object itself is added, so both
        ''' collections then share it.
        ''' </summary>
        Public Sub AddPayAllocations(ByVal addFrom As LabourPayCollection)
            For Each pay In addFrom
                If Me.Contains(pay.Key) Then
                    ' combine the allocations
                    Me(pay.Key).PayAllocations.AddRange(pay.PayAllocations)
                Else
                    Me.Add(pay)
                End If
            Next
        End Sub

        Public Function FindByTradingDayAndJob(ByVal tradingDate As Date, ByVal jobId As Integer) As LabourPay
            For Each pay In Me.Items
                ' Returns the first match in insertion order, or Nothing when no item matches.
                If pay.TradingDay = tradingDate And pay.JobId = jobId Then Return pay
            Next
            Return Nothing
        End Function

        ''' <summary>
        ''' The result holds the same LabourPay objects, not copies.
        ''' </summary>
        Public Function FindByJob(ByVal jobId As Integer) As LabourPayCollection
            Dim found As New LabourPayCollection
            For Each pay In Me.Items
                If pay.JobId = jobId Then found.Add(pay)
            Next
            Return found
        End Function

        Public Function GetPayAllocationCollection() As ReadOnlyPayAllocationCollection
            Dim allocs As New List(Of ReadOnlyPayAllocation)
            For Each pay In Me.Items
                allocs.AddRange(pay.GetPayAllocationCollection)
            Next
            Return New ReadOnlyPayAllocationCollection(allocs)
        End Function

        Public Function GetDistinctShifts() As AttendShiftList
            Dim dss As New AttendShiftList
            For Each pay In Me.Items
                dss.AddRange(pay.GetDistinctShifts)
            Next
            Return dss
        End Function

        ''' <summary>
        ''' Each MxDay whose open time falls in payStartEnd gets one LabourPay per job id. Its range
        ''' is clipped to the overlap of the day and the pay window; for example, a day running
        ''' 06:00 to 02:00 with a window ending at 23:00 gives 06:00 to 23:00.
        ''' </summary>
        Public Sub InitialiseFromMxDayAndJobs(ByVal entityId As Long, ByVal mxDays As MxDayList, ByVal jobIds As List(Of Long), ByVal employeeId As Integer, ByVal payStartEnd As Range(Of Date))
            For Each md In mxDays
                If payStartEnd.IsInRange(md.DayOpen, True) Then
                    For Each jobId In jobIds
                        Dim pay As New LabourPay
                        pay.EntityId = entityId
                        pay.TradingDay = md.CalendarDay
                        pay.TradingDayRange = New DateRange(DateHelper.DateMax(md.DayOpen, payStartEnd.Start), DateHelper.DateMin(md.DayClose, payStartEnd.End))
                        ' A clipped range that is empty or reversed produces no item.
                        If pay.TradingDayRange.End > pay.TradingDayRange.Start Then
                            ' CInt throws OverflowException for a job id beyond the Integer range.
                            pay.JobId = CInt(jobId)
                            pay.EmployeeId = employeeId
                            ' An existing key keeps its stored item, so repeated calls add no
                            ' duplicates.
                            If Not Me.Contains(pay.Key) Then
                                Me.Add(pay)
                            End If
                        End If
                    Next
                End If
            Next
        End Sub

        Public Sub RemoveZeroHours()
            Dim zeroHoursList As New ArrayList

            ' Build list of zero hours labour pay objects
            For Each pay As LabourPay In Me.Items
                ' Only an exact zero total counts here.
                If pay.TotalHours = 0 Then
                    zeroHoursList.Add(pay)
                End If
            Next

            ' Remove the zero hours objects
            For Each zeroHoursLabour As LabourPay In zeroHoursList
                Me.Remove(zeroHoursLabour)
            Next
        End Sub

#Region "Total Hours"

        Public Function TotalHours() As Double
            Dim total As Double = 0
            For Each pay In Me.Items
                total += pay.TotalHours
            Next
            Return total
        End Function

        ''' <summary>
        ''' Each item applies the scheduled flag and category filter itself, and this method only
        ''' sums the results.
        ''' </summary>
        Public Function TotalHours(scheduledHours As Boolean, category As LabourPayCategory) As Double
            Dim total As Double = 0
            For Each pay In Me.Items
                total += pay.TotalHours(scheduledHours, category)
            Next
            Return total
        End Function

#End Region

#End Region

    End Class 'LabourPayCollection

End Namespace 'Brinofen.BusinessObjects.Labour
