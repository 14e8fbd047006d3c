Imports System.ComponentModel
Imports System.Diagnostics


''' <summary>
''' MxPerfCounterServerManager defines counters used by the ObleTia Server Manager
''' </summary>
''' <remarks></remarks>
Public Class MxPerfCounterServerManager
    Implements IMxPerfCounter
    
    Private _categoryName As String = "Mx Server Manager"
    Private _categoryHelp As String = "Counters for the ObleTia Server Manager application"
    ''' <summary>
    ''' MultiInstance means these counters are written through named instances rather than through
    ''' one shared instance.
    ''' </summary>
    Private _categoryType As PerformanceCounterCategoryType = PerformanceCounterCategoryType.MultiInstance

    ''' <summary>
    ''' MxPerfCounters lists the ObleTia Server Manager Counters
    ''' </summary>
    ''' <remarks></remarks>
    Public Enum MxPerfCounters
        <EnumDescription("Messages processed (total)")> MessagesProcessedTotal
        <EnumDescription("Messages processed per time unit (rate)")> MessagesProcessedRate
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
                ' A new collection is built on every read, and counter names come from each
                ' member's EnumDescription through EnumUtils.
                _counters = New CounterCreationDataCollection()
                ' This uses a 64-bit type, unlike the 32-bit Reporting counters, so a long-running
                ' total does not wrap past 2,147,483,647.
                _counters.Add(New CounterCreationData(EnumUtils(Of MxPerfCounters).GetDescription(MxPerfCounters.MessagesProcessedTotal), "The total number of messages processed", PerformanceCounterType.NumberOfItems64))
                ' The rate is the change in the raw count between two samples divided by the
                ' elapsed seconds, so code only increments it.
                _counters.Add(New CounterCreationData(EnumUtils(Of MxPerfCounters).GetDescription(MxPerfCounters.MessagesProcessedRate), "The number of messages processed per unit of time.", PerformanceCounterType.RateOfCountsPerSecond64))

                Return _counters

            Catch ex As Exception
                ' Any failure yields Nothing rather than a partial collection.
                Return Nothing
            End Try
        End Get
    End Property

    Private _counters As CounterCreationDataCollection

End Class
