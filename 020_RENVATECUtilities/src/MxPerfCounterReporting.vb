Imports System.ComponentModel
Imports System.Diagnostics


''' <summary>
''' MxPerfCounterReporting defines the counters used by the ObleTia Reporting Submission System
''' </summary>
''' <remarks></remarks>
Public Class MxPerfCounterReporting
    Implements IMxPerfCounter
    
    Private _categoryName As String = "Mx Reporting"
    Private _categoryHelp As String = "Counters for ObleTia report generation"
    ''' <summary>
    ''' MultiInstance means these counters are written through named instances rather than through
    ''' one shared instance.
    ''' </summary>
    Private _categoryType As PerformanceCounterCategoryType = PerformanceCounterCategoryType.MultiInstance

    ''' <summary>
    ''' MxPerfCounters lists the ObleTia Reporting Services Counters
    ''' </summary>
    ''' <remarks></remarks>
    Public Enum MxPerfCounters
        <EnumDescription("Reports currently generating")> ReportsActive
        <EnumDescription("Reports generated")> ReportsGenerated
        <EnumDescription("Reports generated / second")> ReportsGeneratedPerSecond
        <EnumDescription("Reports retrieved from cache")> ReportsRetrievedFromCache
        <EnumDescription("Reports retrieved from cache / second")> ReportsRetrievedFromCachePerSecond
    End Enum

  
    ''' <summary>
    ''' CategoryName is the Performance Counter Category name to create
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property CategoryName() As String Implements IMxPerfCounter.CategoryName
        Get
            Return _categoryName
        End Get
    End Property

    ''' <summary>
    ''' CategoryHelp specifies the text description for the performance counter category
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property CategoryHelp() As String Implements IMxPerfCounter.CategoryHelp
        Get
            Return _categoryHelp
        End Get
    End Property

    ''' <summary>
    ''' CategoryType specifies whether the peformance counter category only includes a single Instance or multiple Instances.
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property CategoryType() As PerformanceCounterCategoryType Implements IMxPerfCounter.CategoryType
        Get
            Return _categoryType
        End Get
    End Property


    ''' <summary>
    ''' Counters returns a CounterCreationDataCollection containing a CounterCreationData object for each MxPerfCounter.
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks>Each CounterCreationData object specifies the name, help text, and counter type</remarks>
    Public ReadOnly Property Counters() As CounterCreationDataCollection Implements IMxPerfCounter.Counters
        Get
            Try
                ' A new collection is built on every read, so each caller gets fresh
                ' CounterCreationData objects.
                _counters = New CounterCreationDataCollection()

                ' Counter names come from each member's EnumDescription through EnumUtils, so
                ' editing that text renames the counter. The collection keeps the order in which
                ' counters are added here.
                _counters.Add(New CounterCreationData(EnumUtils(Of MxPerfCounters).GetDescription(MxPerfCounters.ReportsActive), "The number of reports currently generating", PerformanceCounterType.NumberOfItems32))
                _counters.Add(New CounterCreationData(EnumUtils(Of MxPerfCounters).GetDescription(MxPerfCounters.ReportsGenerated), "The number of reports that have been generated", PerformanceCounterType.NumberOfItems32))
                ' A RateOfCountsPerSecond counter reports the change in its raw count between two
                ' samples divided by the elapsed seconds, so code only ever increments it.
                _counters.Add(New CounterCreationData(EnumUtils(Of MxPerfCounters).GetDescription(MxPerfCounters.ReportsGeneratedPerSecond), "The number of reports that have been generated per second", PerformanceCounterType.RateOfCountsPerSecond32))
                _counters.Add(New CounterCreationData(EnumUtils(Of MxPerfCounters).GetDescription(MxPerfCounters.ReportsRetrievedFromCache), "The number of reports that have been delivered from the report cache", PerformanceCounterType.NumberOfItems32))
                _counters.Add(New CounterCreationData(EnumUtils(Of MxPerfCounters).GetDescription(MxPerfCounters.ReportsRetrievedFromCachePerSecond), "The number of reports that have been delivered from the report cache per second", PerformanceCounterType.RateOfCountsPerSecond32))

                Return _counters

            Catch ex As Exception
                ' Any failure yields Nothing rather than a partial collection.
                Return Nothing
            End Try
        End Get
    End Property

    ''' <summary>
    ''' Holds only the last collection built. Every read of Counters rebuilds it before returning
    ''' it.
    ''' </summary>
    Private _counters As CounterCreationDataCollection

End Class
