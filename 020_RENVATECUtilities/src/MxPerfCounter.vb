Imports System.Diagnostics

''' <summary>
''' Instance wrapper so callers can depend on IMxPerfCounterCollection; every member forwards to the
''' shared MxPerfCounter methods.
''' </summary>
Public Class MxPerfCounterCollection
    Implements IMxPerfCounterCollection

    Public Sub UpdatePerformanceCounter(action As MxPerfCounter.PerformanceAction, instanceName As String, ParamArray mxPerformanceCounters() As MxPerfCounterReporting.MxPerfCounters) Implements IMxPerfCounterCollection.UpdatePerformanceCounter
        MxPerfCounter.UpdatePerformanceCounter(action, instanceName, mxPerformanceCounters)
    End Sub

    Public Sub UpdatePerformanceCounter(action As MxPerfCounter.PerformanceAction, instanceName As String, ParamArray mxPerformanceCounters() As MxPerfCounterServerManager.MxPerfCounters) Implements IMxPerfCounterCollection.UpdatePerformanceCounter
        MxPerfCounter.UpdatePerformanceCounter(action, instanceName, mxPerformanceCounters)
    End Sub

    Public Sub RemovePerformanceCounterInstances(Of T As {New, IMxPerfCounter})() Implements IMxPerfCounterCollection.RemovePerformanceCounterInstances
        MxPerfCounter.RemovePerformanceCounterInstances(Of T)()
    End Sub

    Public Sub SetupPerformanceCounters(Of T As {New, IMxPerfCounter})(Optional forceRecreate As Boolean = False) Implements IMxPerfCounterCollection.SetupPerformanceCounters
        MxPerfCounter.SetupPerformanceCounters(Of T)(forceRecreate)
    End Sub
End Class

Public Class MxPerfCounter

    ''' <summary>
    ''' Every adjustment, Reset included, is repeated on this instance as well as the named one.
    ''' </summary>
    Private Const TotalInstance As String = "_Total"

    Public Enum PerformanceAction
        Increment
        Decrement
        Reset
    End Enum

    Private Shared Sub AdjustPerformanceCounter(ByVal categoryName As String, ByVal counterName As String,
                                                ByVal instanceName As String, ByVal action As PerformanceAction)

        ' Opened writable and disposed per call, so each adjustment pays a lookup; in a
        ' multi-instance category, writing to an instance name that does not exist yet creates it.
        Using counter = New PerformanceCounter(categoryName, counterName, instanceName, False)
            Select Case action
                Case PerformanceAction.Increment
                    counter.Increment()
                Case PerformanceAction.Decrement
                    counter.Decrement()
                Case PerformanceAction.Reset
                    counter.RawValue = 0
            End Select
        End Using

    End Sub

    Private Shared Sub AdjustPerformanceCounterGeneric(Of T As {New, IMxPerfCounter})(ByVal counterName As String,
                                                                               ByVal instanceName As String,
                                                                               ByVal action As PerformanceAction)

        ' Failures, such as a missing category, are logged and swallowed so counters never break
        ' the caller. If the _Total update fails, the named instance has already changed.
        Try
            Dim pc As New T
            AdjustPerformanceCounter(pc.CategoryName, counterName, instanceName, action)
            AdjustPerformanceCounter(pc.CategoryName, counterName, TotalInstance, action)
        Catch ex As Exception
            MxLogger.LogError(MxLogger.LogCategory.General, MxLogger.EventId.BusinessLogic, 0, ex.Message, Nothing, "")
        End Try

    End Sub

    ''' <summary>
    ''' Method takes a specific action and increments or decrements a list of performance counters for a specific instance.
    ''' </summary>
    ''' <param name="action"></param>
    ''' <param name="instanceName"></param>
    ''' <param name="mxPerformanceCounters"></param>
    ''' <remarks></remarks>
    Public Shared Sub UpdatePerformanceCounter(ByVal action As PerformanceAction, ByVal instanceName As String,
                                               ParamArray mxPerformanceCounters() As MxPerfCounterReporting.MxPerfCounters)

        For Each pc In mxPerformanceCounters
            ' The counter name is the enum member's description, so it must match a CounterName in
            ' the category's Counters list.
            AdjustPerformanceCounterGeneric(Of MxPerfCounterReporting)(EnumUtils(Of MxPerfCounterReporting.MxPerfCounters) _
                                                                .GetDescription(pc), instanceName, action)
        Next

    End Sub

    ''' <summary>
    ''' Method takes a specific action and increments or decrements a list of performance counters for a specific instance.
    ''' </summary>
    ''' <param name="action"></param>
    ''' <param name="instanceName"></param>
    ''' <param name="mxPerformanceCounters"></param>
    ''' <remarks></remarks>
    Public Shared Sub UpdatePerformanceCounter(ByVal action As PerformanceAction, ByVal instanceName As String,
                                               ParamArray mxPerformanceCounters() As MxPerfCounterServerManager.MxPerfCounters)

        For Each pc In mxPerformanceCounters
            AdjustPerformanceCounterGeneric(Of MxPerfCounterServerManager)(EnumUtils(Of MxPerfCounterServerManager.MxPerfCounters) _
                                                                        .GetDescription(pc), instanceName, action)
        Next

    End Sub

    ''' <summary>
    '''   Remove the instances associated with categoryName
    ''' </summary>
    ''' <remarks>
    '''   This method should not be used in the the command-line utility due to its method of launching/killing processes.
    '''   For more information, see documentation for <see cref="PerformanceCounterCategory.Delete(System.String)"/>
    '''   in the .NET framework.
    ''' </remarks>
    Public Shared Sub RemovePerformanceCounterInstances(Of T As {New, IMxPerfCounter})()
        Dim pc As New T
        If PerformanceCounterCategory.Exists(pc.CategoryName) Then

            ' Create category
            Dim category = New PerformanceCounterCategory(pc.CategoryName)

            ' Delete all instances of the category
            Dim instanceNames = category.GetInstanceNames()
            ' RemoveInstance needs a writable counter, hence ReadOnly False. Removing an instance
            ' clears it for the whole category, so the existence check skips the remaining
            ' counters of the same instance.
            For Each instance In instanceNames
                For Each counter In category.GetCounters(instance)
                    counter.ReadOnly = False
                    If PerformanceCounterCategory.InstanceExists(instance, pc.CategoryName) Then
                        counter.RemoveInstance()
                    End If
                    counter.Dispose()
                Next
            Next

        End If
    End Sub

    ''' <summary>
    '''   Performance counters are installed from this method
    ''' </summary>
    ''' <remarks>
    '''   To create Performance counters in either Windows or Web Applications,
    '''   simply call this method from your application's main form's loaded event.
    ''' </remarks>
    Public Shared Sub SetupPerformanceCounters(Of T As {New, IMxPerfCounter})(Optional forceRecreate As Boolean = False)

        Dim pc = New T()
        Dim createCategory = False

        ' Recreation happens when forced, when the category is missing, or when any declared
        ' counter is missing; extra counters in an existing category do not trigger it.
        If forceRecreate OrElse Not PerformanceCounterCategory.Exists(pc.CategoryName) Then
            createCategory = True
        End If

        If Not createCategory Then
            For Each c As CounterCreationData In pc.Counters
                If Not PerformanceCounterCategory.CounterExists(c.CounterName, pc.CategoryName) Then
                    createCategory = True
                    Exit For
                End If
            Next
        End If


        If createCategory Then

            ' Create fails on an existing category, so it is deleted first, losing all its
            ' instances and current values.
            If PerformanceCounterCategory.Exists(pc.CategoryName) Then
                PerformanceCounterCategory.Delete(pc.CategoryName)
            End If

            PerformanceCounterCategory.Create(pc.CategoryName, pc.CategoryHelp, pc.CategoryType, pc.Counters)

        End If
    End Sub

End Class
