' Describes a performance counter category: its name, help text, type and counter definitions.
Imports System.Diagnostics

Public Interface IMxPerfCounter
	ReadOnly Property CategoryName() As String
	ReadOnly Property CategoryHelp() As String
	ReadOnly Property CategoryType() As PerformanceCounterCategoryType
	ReadOnly Property Counters() As CounterCreationDataCollection
End Interface
