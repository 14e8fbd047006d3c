''' <summary>
''' Updates, creates and removes performance counters. Updates take an action, an instance name and
''' counters from either of two counter sets, while setup and removal are chosen by a constructible
''' category type.
''' </summary>
Public Interface IMxPerfCounterCollection
	' Update a performance counter following an instance.
	Sub UpdatePerformanceCounter(action As MxPerfCounter.PerformanceAction, instanceName As String, ParamArray mxPerformanceCounters() As MxPerfCounterReporting.MxPerfCounters)
	Sub UpdatePerformanceCounter(action As MxPerfCounter.PerformanceAction, instanceName As String, ParamArray mxPerformanceCounters() As MxPerfCounterServerManager.MxPerfCounters)

	Sub RemovePerformanceCounterInstances(Of T As {IMxPerfCounter, New})()
	Sub SetupPerformanceCounters(Of T As {IMxPerfCounter, New})(Optional forceRecreate As Boolean = False)
End Interface
